''' <summary>
''' Border drawing styles for a slider, from None through SunkenOuter.
''' </summary>
Public Enum SliderBorderStyle
	None
	Dashed
	Dotted
	Inset
	Outset
	Solid
	Adjust
	Bump
	Etched
	Flat
	Raised
	RaisedInner
	RaisedOuter
	Sunken
	SunkenInner
	SunkenOuter
End Enum
