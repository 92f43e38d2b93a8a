''' <summary>
''' Holds the company and project information objects shared across the program. Each starts as a
''' new instance and can be replaced through its read-write property.
''' </summary>
Public Module MiscInfo

    Private _CompanyInfo As New ClsCompanyInfo
    Private _ProjectInfo As New ClsProjectInfo
    Public Property CompanyInfo As ClsCompanyInfo
        Get
            Return _CompanyInfo
        End Get
        Set(value As ClsCompanyInfo)
            _CompanyInfo = value
        End Set
    End Property
    Public Property ProjectInfo As ClsProjectInfo
        Get
            Return _ProjectInfo
        End Get
        Set(value As ClsProjectInfo)
            _ProjectInfo = value
        End Set
    End Property

End Module
