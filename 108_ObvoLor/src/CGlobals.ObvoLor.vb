''' <summary>
''' The import/export module's entry in the shared catalogue.
''' </summary>
Partial Class CGlobals

	Const MOD_ID_OBVOLOR As Integer = 15

	Public ReadOnly Property ObvoLor() As CModule
		Get
			ObvoLor = New CModule
			With ObvoLor
				.ID = MOD_ID_OBVOLOR
				.Name = "ObvoLor"
				.TType = "DLL"
				.ErrOffset = -1147131504
				.Errors = New Collection
				.Messages = New Collection
				.YesNoQuestions = New Collection
				.Labels = New Collection
				AppendError(.Errors, "EXPORT_CANCELLED", .ErrOffset + 1, .Name, "The export was cancelled.", "", "")
				AppendError(.Errors, "EXPORT_FAILED", .ErrOffset + 2, .Name, "The export failed. The error returned was: %1 (%2, %3)", "", "")
				AppendError(.Errors, "IMPORT_CANCELLED", .ErrOffset + 3, .Name, "The import was cancelled.", "", "")
				AppendError(.Errors, "INVALID_HANDSHAKE_PIN", .ErrOffset + 4, .Name, "The PIN entered is not valid. The container is protected by %1 and was exported by %2.", "", "")
				AppendError(.Errors, "CONTAINER_INTRUSION_DETECTED", .ErrOffset + 5, .Name, "The protection stamp of the container has been altered. The import cannot continue.", "", "")
			End With
		End Get
	End Property
End Class
