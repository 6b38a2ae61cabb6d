Namespace Classes

	<CompilerServices.DesignerGenerated()>
	Partial Class DALDATORBaseUserControl
		Inherits UserControl

		''' <summary>
		''' Clean up any resources being used.
		''' </summary>
		''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			Try
				If (disposing) Then
					If (Not (Me.components) Is Nothing) Then
						Me.components.Dispose()
					End If

				End If
			Catch ex As Exception
				If Not BaseClassEx Is Nothing AndAlso Not BaseClassEx.IsDisposed Then
					BaseClass.SetError(ex, False)
				Else
					Debug.WriteError(Me, ex.Message)
				End If
			Finally
				Try
					MyBase.Dispose(disposing)
				Catch ex As Exception
					If Not BaseClassEx Is Nothing AndAlso Not BaseClassEx.IsDisposed Then
						BaseClass.SetError(ex, False)
					Else
						Debug.WriteError(Me, ex.Message)
					End If
				End Try
			End Try
		End Sub

		Private components As ComponentModel.IContainer

		Private Sub InitializeComponent()
			SuspendLayout()
			AutoScaleDimensions = New SizeF(6.0!, 13.0!)
			AutoScaleMode = AutoScaleMode.Font
			ClientSize = New Size(411, 368)
			ResumeLayout(False)

		End Sub

	End Class

End Namespace
