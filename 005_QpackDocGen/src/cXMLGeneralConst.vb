''' <summary>
''' Supplies key names for /DocGen/General; each read-only property returns its own name as text,
''' which getXMLParams appends to /DocGen/General/ when paramType is GeneralParams.
''' </summary>
Friend Class cXMLGeneralConst

#Region "QPack parmaters Keys"

    Public ReadOnly Property CssFileName() As String
        Get
            Return "CssFileName"
        End Get
    End Property

    Public ReadOnly Property docType() As String
        Get
            Return "docType"
        End Get
    End Property

    Public ReadOnly Property docTitle() As String
        Get
            Return "docTitle"
        End Get
    End Property

    Public ReadOnly Property TOCTitle() As String
        Get
            Return "TOCTitle"
        End Get
    End Property


#End Region

End Class
