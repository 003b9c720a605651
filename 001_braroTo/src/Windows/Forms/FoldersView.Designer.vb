Namespace Windows.Forms

    Partial Class FoldersView
        Inherits System.Windows.Forms.UserControl

#Region " Codice generato da Progettazione Windows Form "

        'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
        Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

        'Richiesto da Progettazione Windows Form
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FoldersView))
            Me.TreeView1 = New System.Windows.Forms.TreeView
            Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
            Me.SuspendLayout()
            '
            'TreeView1
            '
            Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.TreeView1.FullRowSelect = True
            Me.TreeView1.HideSelection = False
            Me.TreeView1.HotTracking = True
            Me.TreeView1.ImageIndex = 4
            Me.TreeView1.ImageList = Me.ImageList1
            Me.TreeView1.Location = New System.Drawing.Point(0, 0)
            Me.TreeView1.Name = "TreeView1"
            Me.TreeView1.SelectedImageIndex = 5
            Me.TreeView1.Size = New System.Drawing.Size(130, 154)
            Me.TreeView1.TabIndex = 0
            Me.TreeView1.TabStop = False
            '
            'ImageList1
            '
            Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
            Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'FoldersView
            '
            Me.BackColor = System.Drawing.SystemColors.Window
            Me.Controls.Add(Me.TreeView1)
            Me.Name = "FoldersView"
            Me.Size = New System.Drawing.Size(136, 174)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
