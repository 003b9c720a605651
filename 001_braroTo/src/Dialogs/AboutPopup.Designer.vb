Namespace Dialogs
  Partial Friend Class AboutPopup
      Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

      Private components As System.ComponentModel.IContainer

      'NOTE: The following procedure is required by the Windows Form Designer
      'It can be modified using the Windows Form Designer.  
      'Do not modify it using the code editor.
      Friend WithEvents VScrollBar1 As braroTo.Windows.Forms.VScrollBar
      Friend WithEvents Button1 As System.Windows.Forms.Button
      Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
      Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

      ' Form overrides dispose to clean up the component list.
      Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
          If disposing Then
              If Not (components Is Nothing) Then
                  components.Dispose()
              End If
          End If
          MyBase.Dispose(disposing)
      End Sub


      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
          Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutPopup))
          Me.VScrollBar1 = New braroTo.Windows.Forms.VScrollBar()
          Me.Button1 = New System.Windows.Forms.Button()
          Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
          Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
          Me.SuspendLayout()
          '
          'VScrollBar1
          '
          Me.VScrollBar1.AutoScrollMargin = New System.Drawing.Size(0, 0)
          Me.VScrollBar1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
          Me.VScrollBar1.Buttons.MouseEnterArrowsColor = System.Drawing.Color.Black
          Me.VScrollBar1.Buttons.NormalArrowsColor = System.Drawing.Color.Lavender
          Me.VScrollBar1.Buttons.NormalBackColor = System.Drawing.Color.FromArgb(CType(144, Byte), CType(173, Byte), CType(205, Byte))
          Me.VScrollBar1.DockPadding = System.Windows.Forms.DockStyle.None
          Me.VScrollBar1.LargeChange = 6
          Me.VScrollBar1.Location = New System.Drawing.Point(441, 110)
          Me.VScrollBar1.Name = "VScrollBar1"
          Me.VScrollBar1.ScrollButton.NormalBackColor = System.Drawing.Color.FromArgb(CType(171, Byte), CType(196, Byte), CType(221, Byte))
          Me.VScrollBar1.Size = New System.Drawing.Size(17, 164)
          Me.VScrollBar1.TabIndex = 1
          '
          'Button1
          '
          Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
          Me.Button1.Location = New System.Drawing.Point(336, 296)
          Me.Button1.Name = "Button1"
          Me.Button1.Size = New System.Drawing.Size(108, 23)
          Me.Button1.TabIndex = 2
          Me.Button1.Text = "OK"
          '
          'LinkLabel1
          '
          Me.LinkLabel1.Location = New System.Drawing.Point(200, 60)
          Me.LinkLabel1.Name = "LinkLabel1"
          Me.LinkLabel1.Size = New System.Drawing.Size(224, 16)
          Me.LinkLabel1.TabIndex = 3
          '
          'LinkLabel2
          '
          Me.LinkLabel2.Location = New System.Drawing.Point(200, 78)
          Me.LinkLabel2.Name = "LinkLabel2"
          Me.LinkLabel2.Size = New System.Drawing.Size(228, 16)
          Me.LinkLabel2.TabIndex = 4
          '
          'AboutPopup
          '
          Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
          Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
          Me.ClientSize = New System.Drawing.Size(470, 330)
          Me.Controls.Add(Me.LinkLabel2)
          Me.Controls.Add(Me.LinkLabel1)
          Me.Controls.Add(Me.Button1)
          Me.Controls.Add(Me.VScrollBar1)
          Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
          Me.ForeColor = System.Drawing.Color.FromArgb(CType(55, Byte), CType(87, Byte), CType(130, Byte))
          Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
          Me.Name = "AboutPopup"
          Me.ShowInTaskbar = False
          Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
          Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
          Me.Text = "sydarioAboutPopup"
          Me.TopMost = True
          Me.ResumeLayout(False)

      End Sub

#End Region

  End Class
End Namespace
