''' <summary>
''' Holds the dead-man sets and pushes the shared GuysPerSet and Symmetrical settings onto every
''' member. It also keeps each guy set's dead-man index (DM_Num) and DMCount in step with the list.
''' The property setters broadcast to existing sets, while InsertItem copies the same values onto
''' each new set before it joins the list. Insert and remove shift the guy sets' indexes before the
''' base list changes, then UpdateDescriptionsAndCount clears labels and refreshes every guy set's
''' count. Validate does the same refresh, validates the parent, and raises the save-related
''' notifications.
''' </summary>
<Serializable>
Public Class ClsDMSet_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsDMSet)
    Implements IUserInputs

    Private _guysperset As Integer
    Private _symmetrical As Boolean = True

    Public Property GuysPerSet As Integer
        Get
            Return _guysperset
        End Get
        Set(ByVal value As Integer)
            _guysperset = value
            ' Only sets already in the list are changed here; sets added later get the value in
            ' InsertItem.
            ForEach(Sub(x) x.GuysPerSet = value)
        End Set
    End Property
    Public Property Symmetrical As Boolean
        Get
            Return _symmetrical
        End Get
        Set(ByVal value As Boolean)
            _symmetrical = value
            ForEach(Sub(x) x.Symmetrical.Value = value)
        End Set
    End Property

    Sub New()
        MyBase.Header = "Deadmen Sets"
    End Sub

    Function IsSpring() As Boolean
        Return Any(Function(DM) DM.IsSpring)
    End Function

    Public Overrides Sub Validate()
        UpdateDescriptionsAndCount()

        Parent.Validate()
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")

    End Sub
    Sub FileIO(ByVal prefix As String)
        ValretroFileIO.FileIOCollection(Me, prefix & "_Deadmen_", "Count", "_", 0)
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As ClsDMSet)
        item.Parent = Me
        item.GuysPerSet = GuysPerSet
        item.Symmetrical.Value = Symmetrical

        ' The symmetrical layout for an empty set is built after GuysPerSet and Symmetrical are
        ' copied, so it follows the collection's settings.
        If item.Count = 0 Then item.MakeNewSymmetrical()

        If Parent IsNot Nothing Then
            For Each Guyset As ClsGuySet In Parent?.GuySets
                ' The new item is not yet in the list here, so Count + 1 is the count after
                ' insertion.
                ' Guys on sets at or after the insertion point move up one to keep their set.
                If Guyset.DM_Num >= index Then
                    ' Only guy sets that move are updated here; the UpdateDescriptionsAndCount
                    ' call after the base insert sets DMCount on every guy set.
                    Guyset.DMCount = Count + 1
                    Guyset.DM_Num += 1
                End If
            Next
        End If

        MyBase.InsertItem(index, item)
        UpdateDescriptionsAndCount()
    End Sub
    Protected Overrides Sub RemoveItem(index As Integer)
        For Each GuySet In Parent.GuySets
            ' A guy set on the removed dead-man gets -1, so it points at no set. Sets above it
            ' move down one. Example: removing index 1 of three gives 1 → -1, 2 → 1, and 0 stays
            ' 0.
            If GuySet.DM_Num = index Then GuySet.DM_Num = -1
            If GuySet.DM_Num > index Then GuySet.DM_Num -= 1
        Next

        MyBase.RemoveItem(index)
        UpdateDescriptionsAndCount()
    End Sub

    Sub UpdateDescriptionsAndCount()
        ' Every set's label is reset to an empty string.
        ForEach(Sub(x) x.Label = "")

        If Parent IsNot Nothing Then
            For Each Guy As ClsGuySet In Parent.GuySets
                Guy.DMCount = Count
            Next
        End If

    End Sub

End Class
