''' <summary>
''' Builds HTML name strings by appending a level number: the default property gives "sectionLevel"
''' &amp; i, Header gives "h" &amp; i, and paragraph gives "p".
''' </summary>
Friend Class cHTMLConst

    Default ReadOnly Property SectionClassLevel(ByVal i As Int16) As String
        Get
            Return "sectionLevel" & i
        End Get
    End Property

    ReadOnly Property Header(ByVal i As Int16) As String
        Get
            Return "h" & i
        End Get
    End Property

    ReadOnly Property paragraph() As String
        Get
            Return "p"
        End Get
    End Property

End Class
