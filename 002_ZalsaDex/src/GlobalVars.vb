Public Module GlobalVars
	''' <summary>
	''' Process-wide setting that every caller shares.
	''' </summary>
	Public Property UnitsGlobal As String = "ENGLISH"

	''' <summary>
	''' ReadStackSys replaces this instance, so held references go stale after a read.
	''' </summary>
	Public Property RefElevs As New ClsReferenceElevations

	''' <summary>
	''' Let Core know to disable Lift Validation
	''' </summary>
	''' <value>true or false</value>
	''' <returns>bool</returns>
	''' <remarks>
	''' When Disabled the Lift Section will be shown and all Lift Data is available on the Menu Tree and the Main View.
	''' </remarks>
	Public Property DisableLiftValidation() As Boolean = True

	''' <summary>
	''' Let Core know to bypass WpfOnly Validation
	''' </summary>
	''' <value>true or false</value>
	''' <returns>bool</returns>
	''' <remarks>
	''' This is used during lift testing. Since ALL data needs to be seeded at the time a model is constructed, this is basically an
	''' override so it can pass the IDelimit Test without having to create its entire model.
	''' </remarks>
	Public Property DisableWPFOnlyValidation() As Boolean = False


	''' <summary>
	''' Let things know we are constructing a lift
	''' </summary>
	''' <value>True or false, all others are WPF Hybrid apps</value>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	Public Property IsLiftAnalysis() As Boolean = False

	''' <summary>
	''' Are we operating accross several WPF Instances?
	''' </summary>
	''' <value>True to all instance</value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property IsLastAnalysis() As Boolean = False

End Module
