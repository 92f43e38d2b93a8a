' Records user edits to drawing entities in an Eyeshot Design (drags of dimension lines and text,
' text replacements and deletions) so they can be saved and replayed later. MoveFrom and MoveTo
' turn mouse positions into points on the entity's plane and move the entity at once. Change_Text
' and Delete edit in place. Each of these passes its change to Add_to_Existing, which keeps one
' record per entity index and type name. FileIO writes or reads the list, and Update_All_Changes
' reapplies every stored record to a design whose entities sit at the same indices. VPDesign must
' be set before the editing methods are called.
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Control

<Serializable()>
Public Class ClsEntityChange_Collection
    Inherits List(Of ClsEntityChange)
    ''' <summary>
    ''' Not serialized with the list because it points at the live design; Update_All_Changes
    ''' assigns it.
    ''' </summary>
    <NonSerialized()>
    Public VPDesign As devDept.Eyeshot.Control.Design

    ''' <summary>
    ''' Deltas for the same entity add up, Delete is replaced on every call, and Text_Override is
    ''' replaced whenever a non-empty one is given.
    ''' Angle is used only when a new entry is created.
    ''' </summary>
    Private Sub Add_to_Existing(ByVal Number As Integer, ByVal EType As String, ByVal Delta As Vector3D, ByVal Angle As Double, _
                                Optional Text_Override As String = "", Optional Delete As Boolean = False)
        ' Records are keyed by the pair of entity index and type name, and the first match wins,
        ' so this method never creates a second record for a pair. Example: dragging a text by
        ' (1,0,0) and then by (0,2,0) leaves one record with delta (1,2,0).
        For Each item As ClsEntityChange In Me
            Dim onechange = item

            If onechange.Entity_Number = Number And onechange.Entity_Type = EType Then
                onechange.Entity_Delta += Delta
                If Text_Override <> "" Then onechange.Text_Override = Text_Override
                ' Delete is copied every time, so a later move or text edit on a deleted entity's
                ' record sets it back to False.
                onechange.Delete = Delete
                Exit Sub
            End If
        Next

        Dim NewChange As New ClsEntityChange(Number, EType, Delta, Angle, Text_Override, Delete)

        Me.Add(NewChange)
    End Sub

    ''' <summary>
    ''' Maps the entity at the index to the type name used in records. It returns Nothing when there
    ''' is no design or the index is out of range, and "NONE" for any type outside the six handled.
    ''' </summary>
    Public Function Entity_Type(ByVal entityIndex As Integer) As String
        If VPDesign IsNot Nothing AndAlso entityIndex >= 0 AndAlso entityIndex <= VPDesign.Entities.Count - 1 Then
            Select Case VPDesign.Entities(entityIndex).GetType
                Case EntityTypes.Diameter
                    Return "DIAMETER"
                Case EntityTypes.Radius
                    Return "RADIUS"
                Case EntityTypes.Dimension
                    Return "DIMENSION"
                Case EntityTypes.Text
                    Return "LEADER_AND_TEXT"
                Case EntityTypes.Line
                    Return "LINE"
                Case EntityTypes.Solid
                    Return "SOLID"
                Case Else
                    Return "NONE"
            End Select
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Uses the same type mapping as Entity_Type but returns the cast entity, so callers can set
    ''' its members by late binding. It does no range check, so the index must already be valid.
    ''' </summary>
    Private Function Entity_Obj(ByVal entityIndex As Integer) As Object
        Select Case VPDesign.Entities(entityIndex).GetType
            Case EntityTypes.Diameter
                Return TryCast(VPDesign.Entities(entityIndex), DiametricDim)
            Case EntityTypes.Radius
                Return TryCast(VPDesign.Entities(entityIndex), RadialDim)
            Case EntityTypes.Dimension
                Return TryCast(VPDesign.Entities(entityIndex), LinearDim)
            Case EntityTypes.Text
                Return TryCast(VPDesign.Entities(entityIndex), Text)
            Case EntityTypes.Line
                Return TryCast(VPDesign.Entities(entityIndex), Line)
            Case EntityTypes.Solid
                Return TryCast(VPDesign.Entities(entityIndex), Solid)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Projects the mouse position onto the entity's plane to give the start point of a drag; an
    ''' entity that is not planar gives a default Point3D.
    ''' </summary>
    Public Function MoveFrom(ByVal entityIndex As Integer, ByVal location As System.Drawing.Point) As Point3D
        Dim FromPoint As New Point3D

        Dim TempEntity As Entities.PlanarEntity = TryCast(VPDesign.Entities(entityIndex), Entities.PlanarEntity)
        If TempEntity IsNot Nothing Then VPDesign.ScreenToPlane(location, TempEntity.Plane, FromPoint)

        Return FromPoint
    End Function

    ''' <summary>
    ''' Applies one step of a drag: the cursor is projected onto the entity's plane, and the
    ''' difference from MoveFrom moves the dimension line or text insertion point and is added to
    ''' the entity's record. Example: MoveFrom (2,3,0) and cursor point (5,3,0) give a delta of
    ''' (3,0,0). MoveFrom then becomes (5,3,0), so the next call adds only the further movement.
    ''' </summary>
    Public Sub MoveTo(ByVal entityIndex As Integer, ByVal location As System.Drawing.Point, ByRef MoveFrom As Point3D, ByRef MoveTo As Point3D)
        If MoveFrom Is Nothing Then Exit Sub
        Dim Delta As New Vector3D

        Dim TempEntity = Entity_Obj(entityIndex)

        Select Case TempEntity.GetType

            Case EntityTypes.Diameter, EntityTypes.Radius, EntityTypes.Dimension, EntityTypes.Text
                VPDesign.ScreenToPlane(location, TempEntity.Plane, MoveTo)
                If MoveTo Is Nothing Then Exit Sub
                Delta = Vector3D.Subtract(MoveTo, MoveFrom)
        End Select

        ' Lines and solids fall to Case Else and are neither moved nor recorded.
        Select Case TempEntity.GetType

            Case EntityTypes.Diameter
                TempEntity.DimLinePosition += Delta
                Add_to_Existing(entityIndex, "DIAMETER", Delta, 0)
            Case EntityTypes.Radius
                TempEntity.DimLinePosition += Delta
                Add_to_Existing(entityIndex, "RADIUS", Delta, 0)
            Case EntityTypes.Dimension
                TempEntity.DimLinePosition += Delta
                Add_to_Existing(entityIndex, "DIMENSION", Delta, 0)
            Case EntityTypes.Text
                TempEntity.InsertionPoint += Delta
                Add_to_Existing(entityIndex, "LEADER_AND_TEXT", Delta, 0)
            Case Else
        End Select

        MoveFrom = MoveTo
    End Sub

    ''' <summary>
    ''' Asks for new text in an input box prefilled with the current text. An empty or unchanged
    ''' answer, which includes cancelling the box, changes nothing.
    ''' </summary>
    Public Sub Change_Text(ByVal EntityIndex As Integer)
        Try
            If EntityIndex <= -1 Then Exit Sub

            Dim entityType As String = Entity_Type(EntityIndex)

            Dim Entity
            Select Case entityType
                Case "DIAMETER"
                    Entity = TryCast(VPDesign.Entities(EntityIndex), DiametricDim)
                Case "RADIUS"
                    Entity = TryCast(VPDesign.Entities(EntityIndex), RadialDim)
                Case "DIMENSION"
                    Entity = TryCast(VPDesign.Entities(EntityIndex), LinearDim)
                Case "LEADER_AND_TEXT"
                    Entity = TryCast(VPDesign.Entities(EntityIndex), Text)

                ' Any other type is tried as Text; the cast gives Nothing for a non-text entity,
                ' and the check below then exits.
                Case Else
                    Entity = TryCast(VPDesign.Entities(EntityIndex), Text)

            End Select

            If Entity Is Nothing Then Exit Sub

            Dim Start_Text As String = Entity.textstring

            Dim Entity_Text As String = InputBox("Enter new text", , Start_Text)

            If Entity_Text <> Start_Text And Entity_Text <> "" Then
                ' Plain text has its string replaced, while a dimension gets a text override that
                ' is shown in place of its measured value.
                If entityType = "LEADER_AND_TEXT" Then
                    Entity.textString = Entity_Text
                Else
                    Entity.textOverride = Entity_Text
                End If

                ' Recorded with a zero delta, so only the text is added to the record.
                Add_to_Existing(EntityIndex, entityType, New Vector3D, 0, Entity_Text)
                VPDesign.Entities.Regen()
                VPDesign.Invalidate()
            End If


        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Hides the entity instead of removing it, so every other record's index still points at the
    ''' same entity.
    ''' </summary>
    Public Sub Delete(ByVal entityIndex As Integer)
        Try
            If entityIndex <= -1 Then Exit Sub

            Dim Entity_Type As String = Me.Entity_Type(entityIndex)

            If VPDesign.Entities(entityIndex) Is Nothing Then Exit Sub

            VPDesign.Entities(entityIndex).Visible = False

            Add_to_Existing(entityIndex, Entity_Type, New Vector3D(0, 0, 0), 0, "", True)
            VPDesign.Entities.Regen()
            VPDesign.Invalidate()

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Function DoesEntityExist(ByVal EntityNum As Integer, ByVal vpd As devDept.Eyeshot.Control.Design) As Boolean
        Return EntityNum >= 0 And EntityNum <= vpd.Entities.Count - 1
    End Function

    ''' <summary>
    ''' Replays the stored records on a design, for example after loading. Records whose index falls
    ''' outside the design's entity list are skipped. For each remaining record the delta, the text
    ''' and then the delete flag are applied.
    ''' </summary>
    Public Sub Update_All_Changes(ByRef vpd As devDept.Eyeshot.Control.Design)
        Try
            VPDesign = vpd

            If Me.Count = 0 Then Exit Sub

            For Each item As ClsEntityChange In Me
                Dim onechange = item
                If DoesEntityExist(onechange.Entity_Number, VPDesign) = False Then Continue For

                Dim Entity_Type = Me.Entity_Type(onechange.Entity_Number)
                Dim Entity As Object = Entity_Obj(onechange.Entity_Number)

                ' A zero delta, as stored by text edits and deletions, is not applied.
                If onechange.Entity_Delta.Length > 0 Then
                    Select Case Entity_Type
                        Case "LEADER_AND_TEXT"
                            Entity.insertionpoint += onechange.Entity_Delta
                        Case "DIMENSION", "DIAMETER", "RADIUS"
                            Entity.DimLinePosition += onechange.Entity_Delta
                        Case Else
                    End Select
                End If

                If Not String.IsNullOrWhiteSpace(onechange.Text_Override) Then
                    Select Case Entity_Type
                        Case "LEADER_AND_TEXT"
                            Entity.textString = onechange.Text_Override
                        Case "DIMENSION", "DIAMETER", "RADIUS"
                            Entity.textOverride = onechange.Text_Override
                        Case Else
                    End Select
                End If

                ' The entity is hidden here directly, so the list is not changed while the For Each
                ' keeps going.
                If onechange.Delete = True Then VPDesign.Entities(onechange.Entity_Number).Visible = False
            Next

            VPDesign.Entities.Regen()


        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writing stores the record count under the prefix plus ENTITY_COUNT, then each record under
    ''' the prefix followed by its index and an underscore, such as prefix0_ and prefix1_. Reading
    ''' expects the same layout.
    ''' </summary>
    Public Sub FileIO(ByVal prefix As String)
        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ValretroFileIO.LineIO((prefix + "ENTITY_COUNT"), Count)

            For i = 0 To Count - 1
                Dim x = Me(i)
                x.FileIO(prefix & String.Format("{0}_", i))
            Next
        Else
            ' Cleared first so a read replaces the records instead of appending to them.
            Me.Clear()
            Dim c As Integer = New Integer
            ValretroFileIO.LineIO(prefix & "ENTITY_COUNT", c)
            For i = 0 To c - 1
                Dim Y As New ClsEntityChange

                Y.FileIO(prefix & String.Format("{0}_", i))

                Me.Add(Y)
            Next
        End If
    End Sub
    Private Function LayerKeyedCollection2() As List(Of String)

        Dim One_Layer As New List(Of String)

        One_Layer.Add("Dimensions")
        One_Layer.Add("Material")

        Return One_Layer
    End Function
End Class
