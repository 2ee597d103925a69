''' <summary>
''' Shows a splash window with a colored frame, a status label and an animated bar made of three
''' disabled flat buttons placed at the same spot. The Load handler creates these controls and the
''' color list, then starts Timer1. Each tick copies Form1.frm3labelstring into the label and moves
''' the bar forward. The tick finds the controls by name, so the names set in Load must match.
''' </summary>
Public Class splashForm3

    ''' <summary>
    ''' Set once btn1 grows past 100 pixels and never cleared, so the white eraser keeps growing on
    ''' every later tick.
    ''' </summary>
    Dim eraserstarted As Boolean = False
    ''' <summary>
    ''' Queue of fill colors for btn1. Each finished sweep takes the front color and moves it to the
    ''' back, so all eight colors repeat in turn.
    ''' </summary>
    Private clrs As New List(Of Color)

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim mgraphics As Graphics = Graphics.FromHwnd(Me.Handle)
        mgraphics.Clear(Me.BackColor)
        Dim alk As Color = Color.Turquoise
        ' The frame is light pink when the file at Form1.alkTxtPath exists, otherwise turquoise.
        If IO.File.Exists(Form1.alkTxtPath) Then
            alk = Color.LightPink
        End If
        Dim framepen As New Pen(alk, 15)
        Dim rect As New Rectangle(0, 0, Width, Height)
        Dim reg As New Region(rect)

        mgraphics.SetClip(reg, Drawing2D.CombineMode.Replace)
        mgraphics.ResetClip()

        mgraphics.DrawRectangle(framepen, rect)
        reg.Dispose()
        framepen.Dispose()
        mgraphics.Dispose()
    End Sub

    Private Sub splashForm3_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim btn3 As New Button
        btn3.Name = "btn3"
        btn3.Location = New Point(22, 24)
        btn3.Width = 0
        btn3.Height = 14
        btn3.Enabled = False
        btn3.ForeColor = Color.White
        btn3.BackColor = Color.White
        btn3.FlatStyle = FlatStyle.Flat
        Me.Controls.Add(btn3)


        Dim btn1 As New Button
        btn1.Name = "btn1"
        btn1.Location = New Point(22, 24)
        btn1.Width = 1
        btn1.Height = 14
        btn1.Enabled = False
        btn1.BackColor = Color.Aqua

        btn1.ForeColor = Color.White
        btn1.FlatStyle = FlatStyle.Flat
        Me.Controls.Add(btn1)

        Dim btn2 As New Button
        btn2.Name = "btn2"
        btn2.Location = New Point(22, 24)
        btn2.Width = 280
        btn2.Height = 14
        btn2.Enabled = False
        btn2.ForeColor = Color.White
        btn2.BackColor = Color.White
        btn2.FlatStyle = FlatStyle.Flat
        Me.Controls.Add(btn2)

        clrs.Add(Color.Yellow)
        clrs.Add(Color.Blue)
        clrs.Add(Color.Crimson)
        clrs.Add(Color.Aqua)
        clrs.Add(Color.Brown)
        clrs.Add(Color.Magenta)
        clrs.Add(Color.Lime)
        clrs.Add(Color.Turquoise)

        Dim lbl As New Label
        lbl.Name = "lbl"
        lbl.Text = "..."
        lbl.AutoSize = True
        lbl.Location = New Point(22, 50)
        Me.Controls.Add(lbl)

        Timer1.Enabled = True


    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Dim lbl3 As Label = DirectCast(Me.Controls("lbl"), Label)
            lbl3.Text = Form1.frm3labelstring

        Catch ex As Exception
        End Try
        Dim btn1 As Button = DirectCast(Me.Controls("btn1"), Button)
        Dim btn2 As Button = DirectCast(Me.Controls("btn2"), Button)
        Dim btn3 As Button = DirectCast(Me.Controls("btn3"), Button)

        ' btn1 starts at width 1 and grows by 1 each tick, so it fills the 280-pixel track after
        ' 279 ticks. The track then keeps btn1's old color as the background for the next sweep,
        ' and yellow is the first new fill color.
        If (btn1.Width >= btn2.Width) Then
            btn1.Width = 1
            btn2.BackColor = btn1.BackColor
            btn1.BackColor = clrs(0)
            clrs.Add(clrs(0))
            clrs.RemoveAt(0)
            btn1.BringToFront()
        End If
        ' btn3 is the white eraser. Once it spans the whole track, the track is reset to white.
        If btn3.Width >= btn2.Width Then
            btn3.Width = 1
            btn2.BackColor = Color.White
            btn3.BringToFront()
        End If
        btn1.Width += 1
        If btn1.Width > 100 Then
            eraserstarted = True
        End If

        If eraserstarted Then
            btn3.Width += 1
        End If
    End Sub
  
End Class
