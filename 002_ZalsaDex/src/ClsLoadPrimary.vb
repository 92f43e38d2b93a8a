' Holds one primary load case: long and short descriptions, a load type, an optional configuration
' and a flat force vector with six entries per node (three forces, then three moments). Forces_Dir
' returns a new vector with every node block rotated about the Y axis by an angle in degrees.
' StaadPro_Load_Out formats the stored vector as joint-load text, one line per joint that has a
' nonzero component, optionally swapping the X and Z axes. Only the load type is exposed for user
' input and help.
Imports System.Windows
Imports MathNet.Numerics.LinearAlgebra.Double

<Serializable>
Public Class ClsLoadPrimary
    Inherits WPFNotificationsBase
    Implements IUserInput

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The caller supplies Number; ClsLoadPrimary_Collection.Add passes Count + 1, so numbers
    ''' follow position in the collection.
    ''' </summary>
    Public Sub New(_Number As Integer,
                   _Desc_Long As String,
                   _Desc_Short As String,
                   _LoadType As String,
                   _Config As ClsConfig,
                   _Forces As DenseVector)

        Me.Number = _Number
        Me.Desc_Long = _Desc_Long
        Me.Desc_Short = _Desc_Short
        Me.LoadType = _LoadType
        Me.Config = _Config
        Me.Forces = _Forces

    End Sub

    ''' <summary>
    ''' Number starts at 0 and Config at Nothing; ClsLoadPrimary_Collection.AddRange later
    ''' overwrites Number with the load's position.
    ''' </summary>
    Public Sub New(_Desc_Long As String,
                   _Desc_Short As String,
                   _LoadType As String,
                   _Forces As DenseVector)

        Me.Number = 0
        Me.Desc_Long = _Desc_Long
        Me.Desc_Short = _Desc_Short
        Me.LoadType = _LoadType
        Me.Config = Nothing
        Me.Forces = _Forces

    End Sub

#Region "Properties"

    Private Property _LoadType As String
    Public Property LoadType As String
        Get
            Return Me._LoadType
        End Get
        Set(value As String)
            Me._LoadType = value
        End Set
    End Property
    ''' <summary>
    ''' This UI entry is the one UserInput returns, so the load type is the only field offered for
    ''' editing and help.
    ''' </summary>
    Public Property LoadTypeUI As New UIString(Me, "LoadType", "LoadType", "", "LoadTypeUI")


    Private Property _Desc_Long As String
    Public Property Desc_Long As String
        Get
            Return Me._Desc_Long
        End Get
        Set(value As String)
            Me._Desc_Long = value
        End Set
    End Property
    Public Property Desc_LongUI As New UIString(Me, "Desc_Long", "", "", "Desc_LongUI")


    Private Property _Desc_Short As String
    Public Property Desc_Short As String
        Get
            Return Me._Desc_Short
        End Get
        Set(value As String)
            Me._Desc_Short = value
        End Set
    End Property
    Public Property Desc_ShortUI As New UIString(Me, "Desc_Short", "", "", "Desc_ShortUI")


    Private Property _Number As Integer
    Public Property Number As Integer
        Get
            Return Me._Number
        End Get
        Set(value As Integer)
            Me._Number = value
        End Set
    End Property

    Private Property _Config As ClsConfig
    ''' <summary>
    ''' Config is private and is set only through the constructors.
    ''' </summary>
    Private Property Config As ClsConfig
        Get
            Return Me._Config
        End Get
        Set(value As ClsConfig)
            Me._Config = value
        End Set
    End Property

    Private Property _Forces As DenseVector
    ''' <summary>
    ''' Layout is six entries per node in the order Fx, Fy, Fz, Mx, My, Mz; Forces_Dir and
    ''' StaadPro_Load_Out both read it in blocks of six.
    ''' </summary>
    Public Property Forces As DenseVector
        Get
            Return Me._Forces
        End Get
        Set(value As DenseVector)
            Me._Forces = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' DirAngle is in degrees and is converted by DegToRad before Cos and Sin. Each block is
    ''' rotated about Y: X' = X·cos − Z·sin and Z' = X·sin + Z·cos, for forces and moments alike. At
    ''' 90° with Fx = 1 and Fz = 0, the result is Fx ≈ 0 and Fz = 1.
    ''' </summary>
    Public Function Forces_Dir(DirAngle As Double) As DenseVector
        Dim CosQ As Double = Math.Cos(DegToRad(DirAngle))
        Dim SinQ As Double = Math.Sin(DegToRad(DirAngle))

        ' The new vector starts at zero and Forces is not changed. The loop stops at Count − 6, so
        ' if Count is not a multiple of six the leftover trailing entries stay zero.
        Dim NewForces = New DenseVector(Me.Forces.Count)

        'Convert to MCI
        For i = 0 To Me.Forces.Count - 6 Step 6

            'Node 1
            Dim F_X1 = Me.Forces(i)
            Dim F_Y1 = Me.Forces(i + 1)
            Dim F_Z1 = Me.Forces(i + 2)

            Dim M_X1 = Me.Forces(i + 3)
            Dim M_Y1 = Me.Forces(i + 4)
            Dim M_Z1 = Me.Forces(i + 5)

            'Rx100
            NewForces(i) = F_X1 * CosQ - F_Z1 * SinQ
            ' Y components pass through unchanged because the rotation is about the Y axis.
            NewForces(i + 1) = F_Y1
            NewForces(i + 2) = F_X1 * SinQ + F_Z1 * CosQ
            NewForces(i + 3) = M_X1 * CosQ - M_Z1 * SinQ
            NewForces(i + 4) = M_Y1
            NewForces(i + 5) = M_X1 * SinQ + M_Z1 * CosQ
        Next

        Return NewForces
    End Function

    ''' <summary>
    ''' Writes a LOAD header, a JOINT LOADS header and a note line, then one line per joint. Each
    ''' line holds the joint number and its nonzero components, with forces formatted through the
    ''' force unit and moments through MomentUnit.
    ''' </summary>
    Public Function StaadPro_Load_Out(ByVal LoadNum As Integer,
                                      ByVal Dir As String,
                                      ByVal Joints As ClsJoint_Collection) As ClsOutput_Collection

        ' Uppercasing lets "x" and "z" match the comparisons below.
        Dir = UCase(Dir)

        Dim Output = New ClsOutput_Collection
        Output.AddLine("LOAD " & LoadNum.ToString & " " & Me.Desc_Long & " " & Dir, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        Output.AddLine("JOINT LOADS", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        Output.AddLine("* All loads are converted to Joint loads to match what is done by ValretroStack", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        Dim RISFEA = New ClsRisFEA
        ' Moments in Forces are lb•in; the block is read under UNITS POUND INCH or NEWTON MMS.
        Dim MomentUnit As New ClsUnit(UnitTypes.Moment, "lb•in", "N•mm", PublicUnits.lb_per_N * PublicUnits.in_per_mm, "#,###,##0.", "#,###,##0.", False)

        For i = 0 To Joints.Count - 1

            ' MatrixRow gives where joint i's six entries start in Forces; joint order follows
            ' Joints, not the vector.
            Dim Index As Integer = RISFEA.MatrixRow(i, 1)

            Dim FX As Double
            Dim FY As Double
            Dim FZ As Double
            Dim MX As Double
            Dim MY As Double
            Dim MZ As Double

            ' An empty Dir or "X" keeps the stored order. Any other value swaps X and Z with no
            ' sign change: stored (1, 2, 3, 4, 5, 6) is written as Fx 3, Fy 2, Fz 1, Mx 6, My 5,
            ' Mz 4.
            If Dir = "" Or Dir = "X" Then
                FX = Me.Forces(Index)
                FY = Me.Forces(Index + 1)
                FZ = Me.Forces(Index + 2)
                MX = Me.Forces(Index + 3)
                MY = Me.Forces(Index + 4)
                MZ = Me.Forces(Index + 5)
            Else
                'Just Switching Direction from X to Z
                FZ = Me.Forces(Index)
                FY = Me.Forces(Index + 1)
                FX = Me.Forces(Index + 2)
                MZ = Me.Forces(Index + 3)
                MY = Me.Forces(Index + 4)
                MX = Me.Forces(Index + 5)
            End If

            ' Joints with all six components zero get no line. The three header lines are still
            ' written when no joint has a load.
            Dim HasNonZeroLoad As Boolean = False
            Dim NewLine As String = Joints(i).Num.ToString
            If FX.IsNotZero Then
                NewLine += "  Fx " & Unit.Force.Lb_N.SendStrToForm(FX, False, False)
                HasNonZeroLoad = True
            End If
            If FY.IsNotZero Then
                NewLine += "  Fy " & Unit.Force.Lb_N.SendStrToForm(FY, False, False)
                HasNonZeroLoad = True
            End If
            If FZ.IsNotZero Then
                NewLine += "  Fz " & Unit.Force.Lb_N.SendStrToForm(FZ, False, False)
                HasNonZeroLoad = True
            End If
            If MX.IsNotZero Then
                NewLine += "  Mx " & MomentUnit.SendStrToForm(MX, False, False)
                HasNonZeroLoad = True
            End If
            If MY.IsNotZero Then
                NewLine += "  My " & MomentUnit.SendStrToForm(MY, False, False)
                HasNonZeroLoad = True
            End If
            If MZ.IsNotZero Then
                NewLine += "  Mz " & MomentUnit.SendStrToForm(MZ, False, False)
                HasNonZeroLoad = True
            End If

            If HasNonZeroLoad Then Output.AddLine(NewLine, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        Next

        ' Two blank lines separate this load block from whatever follows in the output.
        Output.AddBlank()
        Output.AddBlank()

        Return Output.With

    End Function
#End Region

#Region "IUserInput"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Only LoadTypeUI is listed, so Help documents the load type alone; the description UI
            ' entries are not included.
            Return New IEntry() {Me.LoadTypeUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", New ClsOutput_Collection, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Zeroes the existing vector in place rather than replacing it; Forces must already be set.
    ''' </summary>
    Public Sub SetForcesToZero()
        For i = 0 To Me.Forces.Count - 1
            Me.Forces(i) = 0
        Next
    End Sub

End Class
