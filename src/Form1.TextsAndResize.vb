' Holds the form's user-facing text as shared strings, and lets the user resize the top row of
' TableLayoutPanel2 by dragging resizeButton2. The strings are plain fields with initial values,
' so any code in the class can read or replace them at run time. The resize works as a pair of
' handlers. MouseDown records the cursor's screen Y in downy, and MouseUp reads the new Y into
' upy, applies the difference to the row height and clamps the result. MouseUp relies on MouseDown
' having run first, because downy is only set there.
Imports System.ServiceProcess
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports System.Net
Imports System.Diagnostics.Process
Imports System.Text.RegularExpressions
Imports SeldaNor.ClrIEStartPage
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "variables and text"

    ''' <summary>
    ''' Starts empty, and nothing here assigns it, so its content depends on code elsewhere in the
    ''' class.
    ''' </summary>
    Public Shared frm3labelstring As String = ""

    ''' <summary>
    ''' Pipe characters split this and several other messages into segments, and a double pipe
    ''' leaves an empty segment between two parts.
    ''' </summary>
    Public Shared msg_final_1 As String = "Really want to continue?||Close all other applications before Press OK."

    Public Shared msg_final_2 As String = "If you want to see the management screen, delete the text file and run a this program."

    Public Shared msg_final_3 As String = "When you run it later, does not show any message on screen.|Click OK to continue."

    Public Shared msg_final_4 As String = "The operation completed successfully."

    'main Form setting

    Public Shared list00 As String = "LEAVE IT UNCHECKED : Terminate the process / LEAVE IT CHECKED : Do nothing"

    ''' <summary>
    ''' Each listNN text states what one section's checkbox state means; in this group UNCHECKED
    ''' triggers the removal and CHECKED leaves the item alone. The numeric suffixes match the
    ''' section numbers quoted in etc_maintxt, such as 01 to 08 and 14.
    ''' </summary>
    Public Shared list01 As String = "LEAVE IT UNCHECKED : Remove this startup / LEAVE IT CHECKED : Do nothing"

    ''' <summary>
    ''' Same wording as list01, kept as a separate field so each section number has its own text.
    ''' </summary>
    Public Shared list02 As String = "LEAVE IT UNCHECKED : Remove this startup / LEAVE IT CHECKED : Do nothing"

    Public Shared list03 As String = "LEAVE IT UNCHECKED : Remove this bho / LEAVE IT CHECKED : Do nothing"

    Public Shared list04 As String = "LEAVE IT UNCHECKED : Remove this toolbar / LEAVE IT CHECKED : Do nothing"

    Public Shared list05 As String = "LEAVE IT UNCHECKED : Remove this service / LEAVE IT CHECKED : Do nothing"

    Public Shared list06 As String = "LEAVE IT UNCHECKED : Remove this Task scheduler / LEAVE IT CHECKED : Do nothing"

    Public Shared list07 As String = "LEAVE IT UNCHECKED : Remove this file in Global Start-up directory / LEAVE IT CHECKED : Do nothing"

    Public Shared list08 As String = "LEAVE IT UNCHECKED : Remove this Local Group Policy / LEAVE IT CHECKED : Do nothing"

    ''' <summary>
    ''' Unlike its neighbours, this entry has no checked or unchecked action; it describes a list
    ''' that is only read.
    ''' </summary>
    Public Shared list13 As String = "3rd-party Web browser Plugin, Read Only, Do nothing"

    Public Shared list14 As String = "LEAVE IT UNCHECKED : Remove this Chrome Extension / LEAVE IT CHECKED : Do nothing"

    Public Shared list15 As String = "LEAVE IT UNCHECKED : Set as the default download manager in IE. (requires restart explorer.exe) / LEAVE IT CHECKED : Do nothing"

    Public Shared list17 As String = "LEAVE IT UNCHECKED : Remove this IE Context Menu / LEAVE IT CHECKED : Do nothing"

    Public Shared list18 As String = "LEAVE IT UNCHECKED : Remove this IE Extra Button / LEAVE IT CHECKED : Do nothing"

    Public Shared list20 As String = "LEAVE IT UNCHECKED : Remove this Context Menu(Shell Open) / LEAVE IT CHECKED : Do nothing"

    Public Shared list21 As String = "LEAVE IT UNCHECKED : Remove this Context Menu(Shellex Handlers) / LEAVE IT CHECKED : Do nothing"

    Public Shared list22 As String = "LEAVE IT UNCHECKED : Delete the %WINDIR%\system32\drivers\etc\hosts file and create default hosts file. / LEAVE IT CHECKED : Do nothing"

    Public Shared list25 As String = "LEAVE IT UNCHECKED : Remove All System Scripts.(Logon, Logoff, System Startup, System Shutdown) / LEAVE IT CHECKED : Do nothing"

    Public Shared list26 As String = "LEAVE IT UNCHECKED : Remove this RunOnce startup / LEAVE IT CHECKED : Do nothing"

    Public Shared list27 As String = "LEAVE IT UNCHECKED : Remove this RunOnce startup / LEAVE IT CHECKED : Do nothing"

    Public Shared list28 As String = "LEAVE IT UNCHECKED : Remove this RunOnce startup / LEAVE IT CHECKED : Do nothing"

    Public Shared list29 As String = "LEAVE IT UNCHECKED : Remove DNS Server address, if NIC has 127.0.0.1 or 8.8.8.8 (requires reboot) / LEAVE IT CHECKED : Do nothing"

    Public Shared list37 As String = "LEAVE IT UNCHECKED : Remove this HKLM\...\Session Manager\AppCertDlls Registry Value.(requires reboot) / LEAVE IT CHECKED : Do nothing"

    ''' <summary>
    ''' From list40 to list56 the meaning is reversed: CHECKED performs the action and UNCHECKED
    ''' does nothing, so a maintainer changing defaults must not assume one convention for every
    ''' field.
    ''' </summary>
    Public Shared list40 As String = "LEAVE IT CHECKED : Set a default value. HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon - Shell/Userinit and HKCU\Software\Microsoft\Windows NT\CurrentVersion\Winlogon - Shell / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list41 As String = "LEAVE IT CHECKED : Set a default value, HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows - AppInit_DLLs. default value is nothing. (zero length) / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list45 As String = "LEAVE IT CHECKED : Set your IE homepage(google.com, Modify SeldaNor.txt) / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list50 As String = "LEAVE IT CHECKED : Clear the Address Bar Dropdown list. (Windows Explorer and Internet Explorer) / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list51 As String = "LEAVE IT CHECKED : Empty the Recycle Bin / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list53 As String = "LEAVE IT CHECKED : Clear Recent Documents list. / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list54 As String = "LEAVE IT CHECKED : Clean the Notification Area Icon Cache. / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list55 As String = "LEAVE IT CHECKED : Clear All the Internet Explorer's Trusted sites and Restricted sites. / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list56 As String = "LEAVE IT CHECKED : Clear All the Internet Explorer's Allow Pop-up sites. / LEAVE IT UNCHECKED : Do nothing"

    ''' <summary>
    ''' The first convention returns here: UNCHECKED performs the removal or reset.
    ''' </summary>
    Public Shared list65 As String = "LEAVE IT UNCHECKED : Remove Secondary Start Pages / LEAVE IT CHECKED : Do nothing"

    Public Shared list66 As String = "LEAVE IT UNCHECKED : Reset Internet Explorer's LAN Connection Settings. (Automatic Detect settings. Use automatic configuration script. Proxy server)  / LEAVE IT CHECKED : Do nothing"


    Public Shared list67 As String = "LEAVE IT UNCHECKED : Fix WebBrowser StartPage URL in Desktop, QuickLaunch, Pinned Directory. (IE, Chrome, Firefox)  / LEAVE IT CHECKED : Do nothing"


    Public Shared list68 As String = "LEAVE IT UNCHECKED : Remove All HKCU\Software\Microsoft\Windows NT\CurrentVersion\Windows of Run or Load Values, / LEAVE IT CHECKED : Do nothing"

    Public Shared list69 As String = "LEAVE IT UNCHECKED : Remove All Rules of Enforced by Administrator.(chrome, firefox and so on), / LEAVE IT CHECKED : Do nothing"

    Public Shared list80 As String = "LEAVE IT UNCHECKED : Remove fake svchost.exe , csrss.exe , dllhost.exe , spoolsv.exe , smss.exe processes. (not running from C:\Windows\System32) / LEAVE IT CHECKED : Do nothing"

    ''' <summary>
    ''' list96 to list99 use the CHECKED-acts convention; when checked, list96 narrows the run to
    ''' the [00-PROCESS] section, and list97 names the unchecked state as the default.
    ''' </summary>
    Public Shared list96 As String = "LEAVE IT CHECKED : Terminate only Processes, Do [00-PROCESS] / LEAVE IT UNCHECKED : Default mode, Do All Sections."

    Public Shared list97 As String = "LEAVE IT CHECKED : Hide Progress Bar Window at Startup. / LEAVE IT UNCHECKED : Show Progress Bar Window at Startup. (Default)"

    Public Shared list98 As String = "LEAVE IT CHECKED : Run a program one second interval. Add or modify from SeldaNor.txt file. / LEAVE IT UNCHECKED : Do nothing"

    Public Shared list99 As String = "LEAVE IT CHECKED : Run SeldaNor at Windows Startup. / LEAVE IT UNCHECKED : Do nothing"

    Public Shared etc_longbar As String = "Create SeldaNor.txt as the configuration file and delete the UNCHECKED items"

    ''' <summary>
    ''' The section numbers named here are plain text; nothing in this class ties them to the listNN
    ''' fields, so renumbering sections means updating this sentence by hand.
    ''' </summary>
    Public Shared etc_maintxt As String = "Please LEAVE IT CHECKED, if the programs are trustworthy. UNCHECKED items(01, 02, 03, 04, 05, 06, 07, 08, 14, 17, 18, ~ to 37) will be all deleted.|Once the text file is created, It will be run without any screen. Please make sure to close all programs before running it."


    Public Shared etc_count_n As String = "Count the number of matches"

    Public Shared etc_press_r As String = "Press enter key to clear textbox"

    Public Shared etc_sch_mod As String = "Search Mode"

    Public Shared etc_adm_mod As String = "Type the Section Number and Command(on/off). Enables quick CHECK/UNCHECK All of checkboxes. (05-SERVICE Red only)"

    Public Shared etc_quick_m As String = "Click here to enable quick checkboxes"


    Public Shared etc_write_d As String = "Last Write Time"

    Public Shared msg_as_administrator As String = "Right click on SeldaNor and make sure you choose Run as Administrator"

    Public Shared msg_press_ok_to_exit As String = "Press OK to exit"

    Public Shared msg_check_file_names As String = "filename is not seldanor.exe"

    ''' <summary>
    ''' [%%] marks where a number is meant to go; the same marker appears in msg_estimate_timesec
    ''' and cfg_search_url.
    ''' </summary>
    Public Shared msg_need_service_cnt As String = "Services count need to be more than [%%]. Please CHECK again."


    Public Shared msg_unknown_aversion As String = "Unknown SeldaNor Version.||SeldaNor.txt file will be deleted."

    Public Shared msg_disabled_service As String = "Are you sure you wish to disable this Service?"

    Public Shared msg_service_svc_name As String = "Service Name"

    Public Shared msg_service_dsp_name As String = "Service Display Name"

    Public Shared msg_delete__registry As String = "Are you sure you wish to delete this registry?"

    Public Shared msg_clr_all_eventlog As String = "Are you sure you wish to clear all event log?"

    Public Shared msg_estimate_timesec As String = "Estimated time to Complete[%%]Seconds"

    Public Shared msg_experienced_user As String = "Are you Really experienced user of SeldaNor?"

    Public Shared msg_beginner_careful As String = "A beginner has to use SeldaNor extremely carefully."

    Public Shared menu_browsefile As String = "Browse this file"

    Public Shared menu_disablesvc As String = "Disable this Service"

    Public Shared menu_clip_board As String = "Copy list to clipboard and Save list to file"

    Public Shared menu_opn_homepg As String = "Open toolhome.example"

    Public Shared menu_opn_paypal As String = "Donate with PayPal"

    Public Shared menu_extensions As String = "Extension Tools"

    Public Shared menu_delete_reg As String = "Remove from Registry"

    Public Shared menu_opn_notepd As String = "Open with Notepad"

    Public Shared menu_clear_evnt As String = "Clear All Event Log"

    Public Shared menu_web_search As String = "Google Search"

    ''' <summary>
    ''' Text placed at the [%%] marker lands inside the query string, so characters such as spaces
    ''' or ampersands change the resulting URL unless they are encoded.
    ''' </summary>
    Public Shared cfg_search_url As String = "https://www.google.com/search?q=[%%]"

    ''' <summary>
    ''' Computed once, when Form1's shared fields are initialised, from the folder of the running
    ''' executable; if StartupPath is C:\Tools, the result is C:\Tools\SeldaNor.txt.
    ''' </summary>
    Public Shared alkTxtPath As String = Application.StartupPath & "\" & "SeldaNor.txt"

#End Region

    ''' <summary>
    ''' Stores the cursor's screen Y at press time; Cursor.Position uses screen coordinates, so the
    ''' later difference does not depend on where on the button the press happened.
    ''' </summary>
    Private Sub resizeButton2_MouseDown(sender As Object, e As EventArgs) Handles resizeButton2.MouseDown
        downy = Cursor.Position.Y

    End Sub

    ''' <summary>
    ''' Turns the vertical drag distance into a new height for row 0, then clamps it between 70
    ''' pixels and a third of the form's height.
    ''' </summary>
    Private Sub resizeButton2_MouseUp(sender As Object, e As EventArgs) Handles resizeButton2.MouseUp
        Try
            Dim newHeight As Integer
            upy = Cursor.Position.Y
            ' Placeholder only: both branches that change the height overwrite it, and the
            ' no-movement branch returns.
            newHeight = 70
            If upy > downy Then
                ' Dragging down grows the row: height 100 with downy 400 and upy 450 gives 150.
                newHeight = CInt(TableLayoutPanel2.RowStyles(0).Height + upy - downy)
            ElseIf upy < downy Then
                ' Dragging up shrinks the row: height 100 with downy 400 and upy 370 gives 70.
                newHeight = CInt(TableLayoutPanel2.RowStyles(0).Height - (downy - upy))
            Else
                ' No vertical movement means a plain click, so the row height and the text box are
                ' left untouched.
                Return
            End If
            ' The lower limit keeps the row from collapsing; a result of 40 becomes 70.
            If newHeight < 70 Then
                newHeight = 70
            ElseIf newHeight > Me.Height / 3 Then
                ' CInt rounds the third to the nearest integer, with ties going to even; a form
                ' 301 high gives 100.33, stored as 100.
                newHeight = CInt(Me.Height / 3)
            End If

            ' The value written here is also the starting point for the next drag, since MouseUp
            ' reads RowStyles(0).Height afresh each time.
            TableLayoutPanel2.RowStyles(0).Height = newHeight
            ' Redraws RichTextBox1 straight away so its content matches the new row size.
            RichTextBox1.Refresh()

        Catch ex As Exception

        End Try

    End Sub

End Class
