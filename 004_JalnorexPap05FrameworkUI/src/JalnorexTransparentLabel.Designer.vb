Partial Public Class JalnorexTransparentLabel

    ''' <summary>
    ''' Disposes of the resources used by the control.
    ''' </summary>
    ''' <param name="disposing">Only true if the object is being disposed.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (Me.components) Is Nothing) Then
                components.Dispose()
            End If
            _drawFormat.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.Container

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TransparentLabel
        '
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Name = "TransparentLabel"
        Me.Size = New System.Drawing.Size(192, 16)
        Me.TabStop = False
        Me.ResumeLayout(False)

    End Sub

End Class
