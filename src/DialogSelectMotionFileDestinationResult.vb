''' <summary>
''' Outcome of choosing a motion-file destination: SaveAs, SaveAsMy or Ignore.
''' </summary>
Public Enum DialogSelectMotionFileDestinationResult
	SaveAs
	SaveAsMy
	Ignore
End Enum
