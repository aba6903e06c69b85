''' <summary>
''' Holds the printType key, returned as text under its own name.
''' </summary>
Friend Class cXMLItemConst


    Public ReadOnly Property printType() As String
        Get
            Return "printType"
        End Get
    End Property

End Class
