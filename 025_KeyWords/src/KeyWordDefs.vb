Option Explicit On

Imports BELTETO.TextHighlighting
