' Keeps the methods as a list, remembers the chosen one in SelectedItem, and builds a help report
' from each method's name and tooltip. SelectMethod turns a name or alias into an entry. The
' string indexer looks up by exact name only. GetMethodSelectedName reports what is currently
' chosen.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports MathNet.Numerics
<Serializable()> Public Class ClsMethodCollection
    Inherits List(Of ClsMethod)

#Region "Properties"
    ''' <summary>
    ''' Rebuilt on every read: a new output collection gets a centered bold header, the fixed
    ''' colour-legend text, then one block per method. The report therefore follows the list's
    ''' current contents and order.
    ''' </summary>
    Private ReadOnly Property Help As ClsOutput_Collection
        Get


            Dim col As New ClsOutput_Collection
            With col

                .AddHdr(0, "MWFRS Method", "Main Wind Force Resisting System Help", , "NEUTRAL", HorizontalAlignment.Center, , 12, General.HTMLFontStyle.Bold)
                .AddBlank()
                .AddLineMulti("This is the form that allows the user to select which Main Wind Force Resisting System (MWFRS method is to be used in the calculations.   ASCE has several methods that can be used, and in order to use each method several criteria must be met.  This form helps indicate which methods have the criteria met and which have not.  This is done using a simple system:")
                .AddBlank()
                .AddLine("Green = All criteria have been met and the method can be selected.", Colors.Green)
                .AddLine("Red = One or more of the criteria have NOT been met, and so the method can not be selected.", Colors.Red)
                .AddBlank()

                .AddLineMulti("A description of each method can be obtained by hovering the mouse over the method, and then a description will be displayed that explains the basis for the method.  ")
                .AddBlank()
                .AddLineMulti("Click on an option to select it, and also get a list of the criteria in the box to the right.  Criteria which are green mean that it is being met, and criteria that are red are those which are not being met.  If one ore more criteria are not met (Red) then the option can not be saved.")
                .AddBlank()

                'add description of method 
                .AddLineMulti("The description of each method are as follows:")
                .AddBlank()

                ' Each method adds its name in blue, its tooltip as wrapped text, and a blank
                ' separator line.
                For Each method In Me
                    .AddLine(method.Name, Colors.Blue)
                    .AddLineMulti(method.ToolTip)
                    .AddBlank()
                Next


            End With

            Return col
        End Get
    End Property
    Public Property SelectedItem As ClsMethod

#End Region

    Public Sub New()

    End Sub

    Public Sub SelectMethod(MethodName As String)
        ' The name or alias match ignores case. If nothing matches, the first method is selected
        ' instead, and an empty list leaves SelectedItem unchanged.
        If Me.HasItems Then SelectedItem = Me.FirstOrDefault(Function(method As ClsMethod) method.MatchAliasOrName(MethodName), Me.First)

    End Sub

    Default Public Overloads ReadOnly Property Item(methodName As String) As ClsMethod
        Get
            ' Unlike SelectMethod, this compares Name exactly: it ignores aliases, is
            ' case-sensitive, and returns Nothing when the name is absent.
            Return Me.FirstOrDefault(Function(methodItem) methodItem.Name = methodName, Nothing)
        End Get
    End Property


#Region "Reports"
    Public ReadOnly Property GetMethodSelectedName As String
        Get
            ' Falls back to "None" when nothing has been selected.
            Return If(SelectedItem?.Name, "None")
        End Get
    End Property

#End Region

End Class
