''' <summary>
''' Supplies the paramType names that pick which XML branch getXMLParams queries; each property
''' returns its own name, and only SectionParams and GeneralParams have a case there.
''' </summary>
Friend Class cXMLHeadersConst


    Public ReadOnly Property SectionParams() As String
        Get
            Return "SectionParams"
        End Get
    End Property

    Public ReadOnly Property ItemStyleParams() As String
        Get
            Return "ItemStyleParams"
        End Get
    End Property

    Public ReadOnly Property itemTypeParams() As String
        Get
            Return "itemTypeParams"
        End Get
    End Property

    Public ReadOnly Property GeneralParams() As String
        Get
            Return "GeneralParams"
        End Get
    End Property


End Class
