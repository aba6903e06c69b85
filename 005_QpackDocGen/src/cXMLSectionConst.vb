''' <summary>
''' Supplies the element names read beneath a /DocGen/section node chosen by id, for getXMLParams
''' when paramType is SectionParams; each read-only property returns a fixed name.
''' </summary>
Friend Class cXMLSectionConst


    Public ReadOnly Property printType() As String
        Get
            Return "printType"
        End Get
    End Property

    Public ReadOnly Property header() As String
        Get
            Return "header"
        End Get
    End Property

    ''' <summary>
    ''' The property is named type1 but returns "type", so queries use the returned text rather than
    ''' the property name.
    ''' </summary>
    Public ReadOnly Property type1() As String
        Get
            Return "type"
        End Get
    End Property

    Public ReadOnly Property value() As String
        Get
            Return "value"
        End Get
    End Property


    Public ReadOnly Property itemStyle() As String
        Get
            Return "itemStyle"
        End Get
    End Property

    Public ReadOnly Property isNumbered() As String
        Get
            Return "isNumbered"
        End Get
    End Property

    Public ReadOnly Property indexShowHide() As String ' Value = Yes/No
        Get
            Return "indexShowHide"
        End Get
    End Property

    Public ReadOnly Property itemTypesToPrint() As String ' Value = ObjectType,ObjectType,...
        Get
            Return "itemTypesToPrint"
        End Get
    End Property

End Class
