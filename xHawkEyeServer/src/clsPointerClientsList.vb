''' <summary>
''' Typed dictionary collection of pointer clients, with no members of its own.
''' </summary>
Public Class clsPointerClientsList
    Inherits DictionaryBase
End Class
