// The landing report's splash panel is shown by modalShowSplashPanel (toolTipWindow.js); the markup
// calls nothing else of this file.
