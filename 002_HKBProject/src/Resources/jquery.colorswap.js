// Text boxes take the focus colours while they have the focus and the blur colours after.
function focusColorSelectII(field, bgColor, fontColor) { $(field).css({ 'background-color': bgColor, 'color': fontColor }); }
function blurColorII(field, bgColor, fontColor) { $(field).css({ 'background-color': bgColor, 'color': fontColor }); }
