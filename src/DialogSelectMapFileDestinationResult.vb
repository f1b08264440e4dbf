''' <summary>
''' Outcome of choosing a map-file destination: SaveAs, SaveAsMy or Ignore.
''' </summary>
Public Enum DialogSelectMapFileDestinationResult
	SaveAs
	SaveAsMy
	Ignore
End Enum
