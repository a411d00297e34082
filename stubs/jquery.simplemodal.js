// Stand-in for the jQuery SimpleModal plug-in, written for this project: the pages register it,
// but none of their scripts calls any of its members, so it defines none.
