Option Strict Off
Option Explicit On

''' <summary>
''' Members are numbered explicitly; renumbering changes what any stored integer value means.
''' </summary>
Public Enum VersionType
	pdoVersion4 = 0
	pdoVersion5 = 1
	pdoVersion6 = 2
	pdoVersion7 = 3
	pdoVersion8 = 4
   End Enum
