''' <summary>
''' Holds a drag direction paired with a WK_TANGEN value; the parameterless constructor leaves
''' Direction as None and TAN as Nothing.
''' </summary>
Public Class DragInfo
    Public Enum EnmDirection
        Right
        Left
        None
    End Enum

    Public Property Direction As EnmDirection = EnmDirection.None
    Public Property TAN As WK_TANGEN = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores both arguments as given, without checking them.
    ''' </summary>
    Public Sub New(ByVal prmDirection As EnmDirection, ByVal prmTAN As WK_TANGEN)
        Me.Direction = prmDirection
        Me.TAN = prmTAN
    End Sub
End Class
