' Declares one callback that receives a file name as search status.
Option Strict Off
Option Explicit On
Public Interface ISearchEvents
	Sub evtSearchStatus(ByVal sFileName As String)
End Interface
