''' <summary>
''' ReadStackSys swaps StackSys and the global RefElevs for new instances before reading with
''' "READ", so older references are left unchanged.
''' </summary>
Public Module GlobalValretroStack
	Public Property Progress As WPFProgress
	Public Property StackSys As New ClsStackSys
	Public Sub ReadStackSys()
		StackSys = New ClsStackSys
		RefElevs = New ClsReferenceElevations
		StackSys.FileIOTop("READ")
	End Sub

	Public ReadOnly Property ValretroStackUltimateNote As Object = "This feature is in Beta testing and should be used with caution. Once testing is complete it will become a feature that is available only in the 'Ultimate' version of ValretroStack."

End Module
