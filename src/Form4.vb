''' <summary>
''' Lets the user choose Form1's font family, size and bold style, and applies each change at once.
''' Load fills the lists from the installed fonts and sizes 8 to 15, preselects Form1's current font
''' and places the window beside Form1. The list and checkbox handlers all call changefont, which
''' rebuilds Form1.Font from the three controls.
''' </summary>
Public Class Form4

    ''' <summary>
    ''' These hold the name and size to preselect. fnts keeps the size as text, so size comparisons
    ''' go through VB's implicit conversion.
    ''' </summary>
    Dim fntn As String = Nothing, fnts As String = Nothing
    Private Sub Form4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ' Set first, so the font the lists apply below keeps the current bold style.
        CheckBox1.Checked = Form1.Font.Bold
        fntn = Form1.Font.Name
        fnts = Form1.Font.Size
        Dim fonts As New System.Drawing.Text.InstalledFontCollection
        For Each iFont As FontFamily In fonts.Families
            ListBox1.Items.Add(iFont.Name)
            If fntn = iFont.Name Then
                ' Setting SelectedIndex raises SelectedIndexChanged, so Form1's font is reapplied
                ' while the list is still filling.
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
            End If
        Next
        fonts.Dispose()
        Dim chkfound As Boolean = False
        For i As Integer = 8 To 15
            ListBox2.Items.Add(i)
            If fnts = i Then
                ListBox2.SelectedIndex = ListBox2.Items.Count - 1
                chkfound = True
            End If
        Next
        ' A current size outside 8 to 15, such as 8.25, gets its own entry at the top so it can
        ' still be selected.
        If chkfound = False Then
            ListBox2.Items.Insert(0, fnts)
            ListBox2.SelectedIndex = 0
        End If

        Dim myScreen As Screen = Screen.FromPoint(Windows.Forms.Cursor.Position)
        Dim rightX As Integer = Form1.Right
        Dim bottomY As Integer = Form1.Bottom

        If Form1.Right > myScreen.WorkingArea.Right Then rightX = myScreen.WorkingArea.Right
        If Form1.Bottom > myScreen.WorkingArea.Bottom Then bottomY = myScreen.WorkingArea.Bottom
        ' Sets the window 11 pixels inside Form1's lower right corner, kept within the working
        ' area of the screen under the cursor. For example, a right edge of 1366 and a width of
        ' 300 give X = 1055.
        Me.Location = New Point(rightX - Me.Width - 11, bottomY - Me.Height - 11)

    End Sub

    Private Sub changefont()
        ' While either list has no selection, SelectedItem is Nothing and this throws; the empty
        ' Catch then leaves Form1's font unchanged.
        Try
            Form1.Font = New Font(ListBox1.SelectedItem.ToString, ListBox2.SelectedItem.ToString)
            ' Bold is built from the font just set, so it keeps the chosen family and size.
            If CheckBox1.Checked Then Form1.Font = New Font(Form1.Font, FontStyle.Bold)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        changefont()
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        changefont()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        changefont()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' This restores the system default font; each selection change below reapplies it through
        ' changefont.
        fntn = SystemFonts.DefaultFont.Name
        fnts = SystemFonts.DefaultFont.Size
        For i As Integer = 0 To ListBox1.Items.Count - 1
            If fntn = ListBox1.Items(i).ToString Then
                ListBox1.SelectedIndex = i
            End If
        Next
        Dim chkfound As Boolean = False
        For j As Integer = 0 To ListBox2.Items.Count - 1
            If fnts = ListBox2.Items(j).ToString Then
                ListBox2.SelectedIndex = j
                chkfound = True
            End If
        Next
        If chkfound = False Then
            ListBox2.Items.Insert(0, fnts)
            ListBox2.SelectedIndex = 0
        End If
        CheckBox1.Checked = False
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
