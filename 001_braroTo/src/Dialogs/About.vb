' Shows an About popup window with label and value text pairs, two clickable links, an optional
' background image and a scrollable licence text. About keeps the texts, colours and image. Show
' creates an AboutPopup and hands it a reference to the About object, and the popup reads the
' Friend fields directly whenever it paints. A shared PopupShow flag blocks a second popup until
' the first one closes. The popup draws a dashed reversible frame while it is dragged and moves
' only on mouse up.
Imports braroTo.Windows.Forms

Namespace Dialogs
#Region " Main About Dialog class "
  Public Class About

      Private AP As AboutPopup
      Friend _strCodeAndDesign As String
      Friend _CodeAndDesign As String
      Friend _strVersion As String
      Friend _Version As String
      Friend _strBuildDate As String
      Friend _BuildDate As String
      Friend _strAbout As String
      Friend _LicenseTextColor As Color
      Friend _LabelsForeColor As Color
      Friend _StringsForeColor As Color
      Friend Image As Image
      Friend _eMail As String
      Friend _streMail As String
      Friend _strSite As String
      Friend _Site As String

      ''' <summary>
      ''' Shared by every About instance. It is 1 while a popup is open and 0 otherwise, so only one
      ''' popup exists at a time no matter which instance calls Show.
      ''' </summary>
      Friend Shared PopupShow As Byte

      ''' <summary>
      ''' Parameters starting with str are labels drawn at x 120. The others are the values drawn
      ''' just after each label, plus the licence text and the two link texts. The colours start as
      ''' blue for the licence, red for labels and blue for values. Image is not set here, so the
      ''' popup keeps its own background until BackgroundImage is assigned.
      ''' </summary>
      Public Sub New(ByVal strCodeAndDesign As String, _
                     ByVal strVersion As String, _
                     ByVal strBuildDate As String, _
                     ByVal str_eMail As String, _
                     ByVal strSite As String, _
                     ByVal CodeAndDesign As String, _
                     ByVal Version As String, _
                     ByVal BuildDate As String, _
                     ByVal About As String, _
                     ByVal eMail As String, _
                     ByVal Site As String)
          _strCodeAndDesign = strCodeAndDesign
          _strVersion = strVersion
          _strBuildDate = strBuildDate
          _CodeAndDesign = CodeAndDesign
          _Version = Version
          _BuildDate = BuildDate
          _strAbout = About
          _LicenseTextColor = Color.Blue
          _LabelsForeColor = Color.Red
          _StringsForeColor = Color.Blue
          _streMail = str_eMail
          _eMail = eMail
          _strSite = strSite
          _Site = Site
      End Sub

      ''' <summary>
      ''' Returns without doing anything while a popup is open. Otherwise each call builds a new
      ''' popup, so changes made before Show take effect.
      ''' </summary>
      Public Sub Show()
          If PopupShow = 1 Then Exit Sub
          AP = New AboutPopup(Me)
          PopupShow = 1
          AP.Show()
      End Sub

      ''' <summary>
      ''' Replaces the texts and then delegates to Show(). The e-mail label, the site texts and the
      ''' colours keep their earlier values.
      ''' </summary>
      Public Sub Show(ByVal strCodeAndDesign As String, _
                      ByVal strVersion As String, _
                      ByVal strBuildDate As String, _
                      ByVal CodeAndDesign As String, _
                      ByVal Version As String, _
                      ByVal BuildDate As String, _
                      ByVal About As String, _
                      ByVal eMail As String)
          _strCodeAndDesign = strCodeAndDesign
          _strVersion = strVersion
          _strBuildDate = strBuildDate
          _CodeAndDesign = CodeAndDesign
          _Version = Version
          _BuildDate = BuildDate
          _strAbout = About
          _eMail = eMail
          Show()
      End Sub


#Region " Properties "
      Public Property strCodeAndDesign() As String
          Get
              Return _strCodeAndDesign
          End Get
          Set(ByVal Value As String)
              _strCodeAndDesign = Value
          End Set
      End Property

      Public Property strVersion() As String
          Get
              Return _strVersion
          End Get
          Set(ByVal Value As String)
              _strVersion = Value
          End Set
      End Property


      Public Property strBuildDate() As String
          Get
              Return _strBuildDate
          End Get
          Set(ByVal Value As String)
              _strBuildDate = Value
          End Set
      End Property

      Public Property strAbout() As String
          Get
              Return _strAbout
          End Get
          Set(ByVal Value As String)
              _strAbout = Value
          End Set
      End Property


      Public Property CodeAndDesign() As String
          Get
              Return _CodeAndDesign
          End Get
          Set(ByVal Value As String)
              _CodeAndDesign = Value
          End Set
      End Property

      Public Property Version() As String
          Get
              Return _Version
          End Get
          Set(ByVal Value As String)
              _Version = Value
          End Set
      End Property

      Public Property BuildDate() As String
          Get
              Return _BuildDate
          End Get
          Set(ByVal Value As String)
              _BuildDate = Value
          End Set
      End Property

      Public Property LicenseTextColor() As Color
          Get
              Return _LicenseTextColor
          End Get
          Set(ByVal Value As Color)
              _LicenseTextColor = Value
          End Set
      End Property

      Public Property LabelsForeColor() As Color
          Get
              Return _LabelsForeColor
          End Get
          Set(ByVal Value As Color)
              _LabelsForeColor = Value
          End Set
      End Property

      Public Property StringsForeColor() As Color
          Get
              Return _StringsForeColor
          End Get
          Set(ByVal Value As Color)
              _StringsForeColor = Value
          End Set
      End Property

      ''' <summary>
      ''' The popup applies this image only when it is not Nothing.
      ''' </summary>
      Public Property BackgroundImage() As Image
          Get
              Return Image
          End Get
          Set(ByVal Value As Image)
              Image = Value
          End Set
      End Property

      Public Property Site() As String
          Get
              Return _Site
          End Get
          Set(ByVal Value As String)
              _Site = Value
          End Set
      End Property

      Public Property strSite() As String
          Get
              Return _strSite
          End Get
          Set(ByVal Value As String)
              _strSite = Value
          End Set
      End Property
#End Region

  End Class
#End Region

#Region " AboutPopup Form Class"
  Partial Friend Class AboutPopup

      ''' <summary>
      ''' CurX and CurY are where the mouse grabbed the form. CurLeft and CurTop are the proposed
      ''' screen position while dragging.
      ''' </summary>
      Private CurX As Integer
      Private CurY As Integer
      Private CurLeft As Integer
      Private CurTop As Integer
      Private SF As System.Drawing.StringFormat
      Private tFont As Font
      Private refAbout As Dialogs.About
      Private LicenseTextBrush As SolidBrush
      Private LabelsForeBrush As SolidBrush
      Private StringsForeBrush As SolidBrush
      Private LicenseRectangle As Rectangle

      ''' <summary>
      ''' Brushes, link texts and the background are copied from About once, here. Changing colours
      ''' or links on About afterwards does not change an open popup, but the strings are re-read on
      ''' each paint.
      ''' </summary>
      Public Sub New(ByVal About As Dialogs.About)
          InitializeComponent()
          refAbout = About
          LicenseTextBrush = New SolidBrush(About._LicenseTextColor)
          LabelsForeBrush = New SolidBrush(About._LabelsForeColor)
          StringsForeBrush = New SolidBrush(About._StringsForeColor)
          tFont = Font
          SF = New System.Drawing.StringFormat
          ' The licence text is clipped to this box, whose bottom is at y 271.
          LicenseRectangle = New Rectangle(120, 116, 310, 155)
          LinkLabel1.Text = About._eMail
          LinkLabel2.Text = About._Site
          If Not About.Image Is Nothing Then BackgroundImage = About.Image
          ' MeasureString with the box width of 310 and unlimited height reports the wrapped line
          ' count in Lines. That count becomes the scroll bar maximum, so each scroll step is one
          ' text line. For example, 20 wrapped lines give a Maximum of 20.
          Dim Lines As Integer
          Using G As Graphics = CreateGraphics()
              G.MeasureString(About._strAbout, Font, New SizeF(LicenseRectangle.Width, Integer.MaxValue), SF, 0, Lines)
          End Using
          VScrollBar1.Maximum = Lines
      End Sub

#Region " Events "

      ''' <summary>
      ''' Clears the flag so About.Show can open a new popup, then closes and releases the form.
      ''' </summary>
      Private Sub Button1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseUp
          Dialogs.About.PopupShow = 0
          Close()
          Dispose()
      End Sub

      Private Sub AboutPopup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
          ' Any other close, such as Alt+F4, clears the flag too.
          Dialogs.About.PopupShow = 0
      End Sub

      Private Sub About_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
          Cursor = Cursors.SizeAll
          ' Confines the cursor so the dragged window stays inside the primary screen's working
          ' area. If the mouse is 50 px right of the window's left edge, the clip starts at screen
          ' x 51, so the window's left can go no lower than 1. The right limit is the working
          ' width minus the window width.
          Dim AboutRect As Rectangle = New Rectangle(MousePosition.X - Me.Left + 1, MousePosition.Y - Me.Top + 1, Screen.PrimaryScreen.WorkingArea.Width - Me.Width - 1, Screen.PrimaryScreen.WorkingArea.Height - Me.Height - 1)
          Cursor.Clip = AboutRect
          ' Keeps the grab offset and the current position. The first frame is drawn here so the
          ' first MouseMove can erase it.
          CurX = e.X
          CurY = e.Y
          CurLeft = Me.Left
          CurTop = Me.Top
          DrawMovedBorder()
      End Sub

      Private Sub About_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
          ' DrawMovedBorder inverts pixels, so the first call erases the old frame at the previous
          ' position and the second draws it at the new one.
          If e.Button = MouseButtons.Left Then
              DrawMovedBorder()
              CurLeft = MousePosition.X - CurX
              CurTop = MousePosition.Y - CurY
              DrawMovedBorder()
          End If
      End Sub

      Private Sub About_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
          ' Erases the last frame before the real move, so no dashed outline is left on screen.
          DrawMovedBorder()
          Me.Cursor = Cursors.Default
          Left = CurLeft
          Top = CurTop
          ' Clearing the clip frees the cursor on every screen.
          Cursor.Clip() = Rectangle.Empty
      End Sub

      Private Sub DrawMovedBorder()
          ' The frame sits 1 px outside the window on the top and left, and extends past it on the
          ' bottom and right.
          Dim myRectangle As New Rectangle(CurLeft - 1, CurTop - 1, Me.Width + 3, Me.Height + 3)
          ControlPaint.DrawReversibleFrame(myRectangle, Color.Black, FrameStyle.Dashed)
      End Sub

      Private Sub About2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
          ' Labels are drawn at x 120 on rows 16 px apart (16, 32, 48, 64, 80). The e-mail and
          ' site values are shown by the link labels instead of being drawn here.
          e.Graphics.DrawString(refAbout._strCodeAndDesign, tFont, LabelsForeBrush, 120, 16)
          e.Graphics.DrawString(refAbout._strVersion, tFont, LabelsForeBrush, 120, 32)
          e.Graphics.DrawString(refAbout._strBuildDate, tFont, LabelsForeBrush, 120, 48)
          e.Graphics.DrawString(refAbout._streMail, tFont, LabelsForeBrush, 120, 64)
          e.Graphics.DrawString(refAbout._strSite, tFont, LabelsForeBrush, 120, 80)

          ' Each value starts right after its label. For a label measured 60 px wide, the value is
          ' drawn at x 180.
          e.Graphics.DrawString(refAbout._CodeAndDesign, tFont, StringsForeBrush, GetLeftPosition(e.Graphics, refAbout._strCodeAndDesign), 16)
          e.Graphics.DrawString(refAbout._Version, tFont, StringsForeBrush, GetLeftPosition(e.Graphics, refAbout._strVersion), 32)
          e.Graphics.DrawString(refAbout._BuildDate, tFont, StringsForeBrush, GetLeftPosition(e.Graphics, refAbout._strBuildDate), 48)
          e.Graphics.SetClip(LicenseRectangle)
          ' The layout box is shifted up by Value × Font.Height and grown by the same amount, so
          ' its bottom stays at 271 while the clip hides the lines above 116. With Value 3 and a
          ' font height of 13, the top is 77 and the height is 194.
          e.Graphics.DrawString(refAbout._strAbout, Font, LicenseTextBrush, New RectangleF(120, 116 - VScrollBar1.Value * Font.Height, 310, 155 + VScrollBar1.Value * Font.Height), SF)
      End Sub

      ''' <summary>
      ''' The width of 10000 keeps the label on one line; CInt rounds the measured width.
      ''' </summary>
      Private Function GetLeftPosition(ByVal G As System.Drawing.Graphics, ByVal OffsetString As String) As Integer
          Return CInt(G.MeasureString(OffsetString, tFont, 10000).Width) + 120
      End Function

      Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VScrollBar1.ValueChanged
          ' Repaints only the licence box, which is the only area that depends on the scroll
          ' value.
          Invalidate(LicenseRectangle)
      End Sub

      Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
          ' Only deltas of exactly -120 and 120 scroll; any other wheel delta is ignored.
          ' Scrolling down stops at Maximum − LargeChange + 1, the highest value the scroll bar
          ' itself allows, and scrolling up stops at 0.
          If e.Delta = -120 Then
              If VScrollBar1.Value <= VScrollBar1.Maximum - VScrollBar1.LargeChange Then VScrollBar1.Value += 1
          ElseIf e.Delta = 120 Then
              If VScrollBar1.Value >= 1 Then VScrollBar1.Value -= 1
          End If
      End Sub

      Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
          Try
              ' Opens the default mail handler. Any failure, such as having no handler, is
              ' swallowed.
              Process.Start("mailto:" & LinkLabel1.Text)
          Catch ex As Exception
          End Try
      End Sub

      Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
          Try
              Process.Start("http://" & LinkLabel2.Text)
          Catch ex As Exception
          End Try
      End Sub

#End Region


  End Class

#End Region

End Namespace
