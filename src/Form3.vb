''' <summary>
''' Builds a busy indicator at load time from three controls created in code, then lets Timer1
''' animate it. Each tick copies Form1's shared label text into the label and slides the small blue
''' button along the progress bar, growing and shrinking it as it goes. OnPaint frames the form in
''' turquoise, or in light pink when the file at Form1's path exists.
''' </summary>
Public Class Form3

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Controls are looked up by the names set in Form3_Load, and the Try swallows the
            ' error if the label is missing.
            Dim l As Label = Me.Controls("lbl")
            l.Text = Form1.frm3labelstring
        Catch ex As Exception
        End Try
        Dim b As Button = Me.Controls("btn")
        Dim x As Integer = b.Location.X
        Dim y As Integer = b.Location.Y
        Dim w As Integer = b.Width
        Dim v As Integer = 1
        ' At the left edge the button widens to 101 px before moving. Past x 200 it shifts right
        ' and narrows by one pixel per tick.
        If x < 33 Then
            If b.Width > 100 Then
                x += v
            Else
                b.Width += v
            End If
        ElseIf x > 200 Then
            x += v
            b.Width -= v
        Else
            x += v
        End If
        ' When the width drops below 4, the button restarts at x 22 with width 4, matching
        ' Form3_Load, so the cycle repeats.
        If b.Width < 4 Then
            b.Width = 4
            b.Location = New Point(22, y)
            Exit Sub
        End If
        b.Location = New Point(x, y)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Drawing goes through a Graphics taken from the window handle rather than e.Graphics, so
        ' it is disposed here.
        Dim g As Graphics = Graphics.FromHwnd(Me.Handle)
        g.Clear(Me.BackColor)
        Dim pencolor As Color = Color.Turquoise
        If System.IO.File.Exists(Form1.alktxtpath) Then
            pencolor = Color.LightPink
        End If
        Dim myPen As New Pen(pencolor, 20)
        Dim r As New Rectangle(0, 0, Me.Width, Me.Height)
        Dim pointRegion As New Region(r)
        g.SetClip(pointRegion, System.Drawing.Drawing2D.CombineMode.Replace)
        g.ResetClip()
        ' The rectangle uses the form's outer size, and the 20 px pen is centred on its edge, so
        ' part of the stroke falls outside the visible client area.
        g.DrawRectangle(myPen, r)
        pointRegion.Dispose()
        myPen.Dispose()
        g.Dispose()
    End Sub

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim b As New Button
        b.Name = "btn"
        b.Location = New Point(22, 22)
        b.Width = 4
        b.Height = 14
        b.BackColor = Color.DodgerBlue
        b.Enabled = False
        b.FlatStyle = FlatStyle.Popup
        Me.Controls.Add(b)

        Dim p As New ProgressBar
        p.Name = "pgbar"
        p.Location = New Point(22, 24)
        p.Width = 280
        p.Height = 10
        If System.IO.File.Exists(Form1.alktxtpath) Then
            p.ForeColor = Color.Red
        End If
        Me.Controls.Add(p)

        Dim l As New Label
        l.Name = "lbl"
        l.Text = "..."
        l.AutoSize = True
        l.Location = New Point(22, 50)
        Me.Controls.Add(l)
        Timer1.Enabled = True
    End Sub
End Class
