''' <summary>
''' Signature for handlers that receive an error message and its source.
''' </summary>
Public Delegate Sub sysDlgLogError(ByVal errMessage As String, ByVal errSource As String)
