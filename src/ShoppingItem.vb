''' <summary>
''' One shopping entry: a name, which the form uses as its collection key and list text, and a
''' checked flag that starts False.
''' </summary>
Public Class ShoppingItem
    Private mItemName As String
    Private mItemChecked As Boolean = False

    Public Property ItemName() As String
        Get
            Return mItemName
        End Get
        Set(ByVal Value As String)
            mItemName = Value
        End Set
    End Property

    Public Property ItemChecked() As Boolean
        Get
            Return mItemChecked
        End Get
        Set(ByVal Value As Boolean)
            mItemChecked = Value
        End Set
    End Property
End Class
