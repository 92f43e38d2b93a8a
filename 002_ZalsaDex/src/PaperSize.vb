Imports System.Windows

Public Class PaperSize

    ' reference
    'https://www.media-cybernetics.com/ImpactSoftware/Transparency/Printing%20and%20Subsampling.htm#3

    Public Shared LeftMargin As Double = 0.1 * PXPerInch
    Public Shared RightMargin As Double = 0.1 * PXPerInch
    Public Shared TopMargin As Double = 0.1 * PXPerInch
    Public Shared BottomMargin As Double = 0.1 * PXPerInch

    Public Property Name As String

    ''' <summary>
    ''' Width of the paper in millimter units.
    ''' </summary>
    Private Property WidthMM As Double
        Get
            Return If(IsPortraitMode = True, _WidthMM, _HeightMM)
        End Get
        Set(value As Double)
            If IsPortraitMode = True Then
                _WidthMM = value
            Else
                _HeightMM = value
            End If
        End Set
    End Property
    Private _WidthMM As Double

    ''' <summary>
    ''' Width of the paper in inch units.
    ''' </summary>
    Public Property WidthInch As Double
        Get
            Return WidthMM / 25.4
        End Get
        Set(value As Double)
            WidthMM = value * 25.4
        End Set
    End Property

    ''' <summary>
    ''' Width of the paper in pixel units.
    ''' </summary>
    Public ReadOnly Property WidthPx As Integer
        Get
            Return Convert.ToInt32(WidthInch * 96)
        End Get
    End Property

    ''' <summary>
    ''' Height of the paper in millimeter units.
    ''' </summary>
    Public Property HeightMM As Double
        Get
            Return If(IsPortraitMode = True, _HeightMM, _WidthMM)
        End Get
        Set(value As Double)
            If IsPortraitMode = True Then
                _HeightMM = value
            Else
                _WidthMM = value
            End If
        End Set
    End Property
    Private _HeightMM As Double

    ''' <summary>
    ''' Height of the paper in inch units.
    ''' </summary>
    Public Property HeightInch As Double
        Get
            Return HeightMM / 25.4
        End Get
        Set(value As Double)
            HeightMM = value * 25.4
        End Set
    End Property

    ''' <summary>
    ''' Height of the paper in pixel units.
    ''' </summary>
    Public ReadOnly Property HeightPx As Integer
        Get
            Return Convert.ToInt32(HeightInch * 96)
        End Get
    End Property

    ''' <summary>
    ''' Size of the paper in pixel units.
    ''' </summary>
    Public ReadOnly Property PaperSize As Size
        Get
            Dim s As New Size(Me.WidthPx, Me.HeightPx)
            Return s
        End Get
    End Property

    ''' <summary>
    ''' Size of the paper in pixel units with margins cut out.
    ''' </summary>
    Public ReadOnly Property PrintableSize As Size
        Get
            Dim s As New Size(Me.WidthPx - LeftMargin - RightMargin, Me.HeightPx - TopMargin - BottomMargin)
            Return s
        End Get
    End Property

    Public Property IsPortraitMode As Boolean = True

    ''' <summary>
    ''' Creates an instance of the <see cref="PaperSize"/> class based on a specified paper size in millimeter units.
    ''' </summary>
    ''' <param name="_Name">The name of the paper size.</param>
    ''' <param name="_WidthMM">The width of the paper in millimeter units.</param>
    ''' <param name="_HeightMM">The height of the paper in millimeter units.</param>
    Public Sub New(_Name As String, _WidthMM As Double, _HeightMM As Double)
        Name = _Name
        Me._WidthMM = _WidthMM
        Me._HeightMM = _HeightMM
    End Sub

End Class
