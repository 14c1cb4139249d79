Option Strict Off
Option Explicit On

''' <summary>
''' Zero is the default, so an unassigned ZoomType variable holds pdoNoVary.
''' </summary>
Public Enum ZoomType
	pdoNoVary = 0
	pdoFitPage = 1
	pdoFitWidth = 2
	pdoFitHeight = 3
	pdoFitVisibleWidth = 4
	pdoPreferred = 5
   End Enum
