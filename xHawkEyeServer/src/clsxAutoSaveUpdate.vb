Imports ClassLibrary

''' <summary>
''' Declares no members, so its instances hold no state and do nothing.
''' </summary>
Public Class clsxAutoSaveUpdate

End Class
