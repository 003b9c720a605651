Namespace Windows.Forms

Partial Public Class NumericUpDown
    Inherits BaseControl

#Region " Upper code not for touch "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Component clean
            If Not (Me.components) Is Nothing Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New braroTo.Windows.Forms.Button()
        Me.Button2 = New braroTo.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(8, 6)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(28, 15)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = ""
        Me.TextBox1.WordWrap = False
        '
        'Button1
        '
        Me.Button1.AllowForceDrawBorder = True
        Me.Button1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.Button1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.Button1.ColorOffMode = System.Drawing.Color.Lime
        Me.Button1.ColorOnMode = System.Drawing.Color.Black
        Me.Button1.DockPadding = System.Windows.Forms.DockStyle.None
        Me.Button1.Font = New System.Drawing.Font("Webdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Button1.Location = New System.Drawing.Point(50, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(20, 20)
        Me.Button1.Style = braroTo.Windows.Forms.Button.DrawStyleEnum.TextColor
        Me.Button1.TabIndex = 0
        Me.Button1.TabStop = False
        Me.Button1.Text = "5"
        Me.Button1.TextOffset = New System.Drawing.Point(0, -1)
        '
        'Button2
        '
        Me.Button2.AllowForceDrawBorder = True
        Me.Button2.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.Button2.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.Button2.ColorOffMode = System.Drawing.Color.Lime
        Me.Button2.ColorOnMode = System.Drawing.Color.Black
        Me.Button2.DockPadding = System.Windows.Forms.DockStyle.None
        Me.Button2.Font = New System.Drawing.Font("Webdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Button2.Location = New System.Drawing.Point(82, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(20, 20)
        Me.Button2.Style = braroTo.Windows.Forms.Button.DrawStyleEnum.TextColor
        Me.Button2.TabIndex = 0
        Me.Button2.TabStop = False
        Me.Button2.Text = "6"
        Me.Button2.TextOffset = New System.Drawing.Point(0, -4)
        '
        'NumericUpDown
        '
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "NumericUpDown"
        Me.Size = New System.Drawing.Size(120, 22)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
