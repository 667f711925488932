' Lists top-level dialog windows whose title holds a "DXSpotter:" and "cluster" marker, and lets
' the user command the selected one with text sent through WM_COPYDATA. Each command button checks
' the list selection, then calls SendMessageToSpotter, which finds the target window again by
' rebuilding its exact title. Replies come back as WM_COPYDATA messages to this form: WndProc
' stores the reply's dwData in m_nResult and shows its text in richTextBoxInfo. OnButtonClose
' reads m_nResult right after sending "IsConnected", so it sees whatever the latest reply left
' there, or -1 if no reply has come.
Imports System.Runtime.InteropServices

Public Class MainForm

    ' Win API definitions and structures
    Public Const WM_SYSCOMMAND As Int32 = &H112
    Public Const WM_COPYDATA As Int32 = &H4A
    Public Const SC_CLOSE As Int32 = &HF060
    Public Const GW_HWNDNEXT As Int32 = 2
    ''' <summary>
    ''' With both arguments Nothing this returns the topmost top-level window; with a class and a
    ''' title it returns only an exact match.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr
    Private Declare Function GetNextWindow Lib "user32" Alias "GetWindow" (ByVal hWnd As IntPtr, ByVal wFlag As Int32) As IntPtr
    ''' <summary>
    ''' The title is written into the caller's string buffer, so that string must already hold at
    ''' least nCount characters.
    ''' </summary>
    Private Declare Function GetWindowTextA Lib "user32" (ByVal hWnd As IntPtr, ByVal lpWindowName As String, ByVal nCount As Int32) As Int32
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32

    ''' <summary>
    ''' Mirrors the Win32 COPYDATASTRUCT layout, so the field order must not change: dwData is a
    ''' free value, cbData a byte count and lpData a pointer to the payload.
    ''' </summary>
    Private Structure CopyData
        Public dwData As IntPtr
        Public cbData As Int32
        Public lpData As IntPtr
    End Structure

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Fill the listbox
        EnumSpotters()
        ' The list is filled before the base OnLoad runs, so Load event handlers already see it
        ' populated.
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim cdata As CopyData
        Select Case m.Msg
            Case WM_COPYDATA
                ' LParam points to a structure owned by the sender, so it is copied out here while
                ' the message is being handled.
                cdata = CType(Marshal.PtrToStructure(m.LParam, GetType(CopyData)), CopyData)
                ' Holds the status value of the reply, which OnButtonClose tests against 0.
                m_nResult = cdata.dwData
                If (cdata.cbData > 0) Then
                    ' The payload is read as ANSI text up to its first null, then cut to cbData
                    ' characters.
                    richTextBoxInfo.Text = Marshal.PtrToStringAnsi(cdata.lpData).Substring(0, cdata.cbData)
                End If
        End Select
        ' Every message, WM_COPYDATA included, still reaches the base handler.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Stays -1 until the first WM_COPYDATA reply arrives.
    ''' </summary>
    Protected m_nResult As Object = -1

    Protected Sub EnumSpotters()
        listBoxDXS.Items.Clear()
        Dim nWnd As IntPtr
        Dim sTitle As String
        nWnd = FindWindow(vbNullString, vbNullString)
        Dim nCount As Int32 = 0
        Dim sWords As String() = Nothing
        ' Runs a fixed 1001 passes (nCount 0 to 1000) instead of stopping at the end of the window
        ' list; zero handles are skipped.
        Do
            ' A fresh 260-space buffer each pass keeps text from an earlier, longer title from
            ' leaking into this one.
            sTitle = New String(" "c, 260)
            nWnd = GetNextWindow(nWnd, GW_HWNDNEXT)
            If (nWnd <> IntPtr.Zero) Then
                GetWindowTextA(nWnd, sTitle, 260)
                If (sTitle.Length > 0) AndAlso (sTitle.Contains("DXSpotter:") And sTitle.Contains("cluster")) Then
                    Dim sAfterColon As String = sTitle.Substring(sTitle.IndexOf(":"c) + 1)
                    sAfterColon.Trim()
                    ' The text after the colon begins with a space, so for a title like "<marker>
                    ' X1ABC cluster" the split gives "", "X1ABC", "cluster", and index 1 is the
                    ' name.
                    sWords = sAfterColon.Split(New Char() {" "c})
                    listBoxDXS.Items.Add(sWords(1))
                    ' Each added match resets the selection to the first entry.
                    If (listBoxDXS.Items.Count > 0) Then
                        listBoxDXS.SelectedIndex = 0
                    End If
                End If
            End If
            nCount = nCount + 1
        Loop Until nCount > 1000
    End Sub

    Function VarPtr(ByRef e As Object, ByRef gch As GCHandle) As IntPtr
        ' Returns the object's address, pinned until the caller frees gch.
        gch = GCHandle.Alloc(e, GCHandleType.Pinned)
        Return gch.AddrOfPinnedObject
    End Function

    Protected Sub SendMessageToSpotter(ByVal strMessage As String)
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            Dim strTitle As String = listBoxDXS.Text
            strTitle = "DXSpotter: " & strTitle & " cluster"
            ' The title is rebuilt from the selected name in the same form EnumSpotters matched,
            ' and "#32770" limits the search to dialog-class windows.
            Dim hwnd As IntPtr = FindWindow("#32770", strTitle)
            If (Not hwnd.Equals(IntPtr.Zero)) Then
                Dim gchMessage, gchData As GCHandle
                Dim cdata As CopyData = New CopyData()
                cdata.lpData = VarPtr(strMessage, gchMessage)
                ' The form's own handle goes in dwData so the target can send its WM_COPYDATA
                ' reply back here.
                cdata.dwData = Me.Handle
                ' The byte count is two per character: "Connect:X1ABC" has 13 characters, giving
                ' 26.
                cdata.cbData = strMessage.Length * 2
                SendMessage(hwnd, WM_COPYDATA, 0, VarPtr(cdata, gchData))
                ' SendMessage waits until the target has handled the message, so the pinned data
                ' is released only after it has been read.
                gchData.Free()
                gchMessage.Free()
            End If
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonOK(ByVal sender As Object, ByVal e As EventArgs) Handles buttonOK.Click
        Me.Close()
    End Sub

    Private Sub OnButtonRefresh(ByVal sender As Object, ByVal e As EventArgs) Handles buttonRefresh.Click
        EnumSpotters()
    End Sub

    ''' <summary>
    ''' Closes the selected window only if its reply to "IsConnected" leaves m_nResult at 0; any
    ''' other value shows a warning instead.
    ''' </summary>
    Private Sub OnButtonClose(ByVal sender As Object, ByVal e As EventArgs) Handles buttonClose.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            Dim strTitle As String = listBoxDXS.Text
            strTitle = "DXSpotter: " & strTitle & " cluster"
            SendMessageToSpotter("IsConnected")
            If m_nResult = 0 Then
                Dim hwnd As IntPtr = FindWindow("#32770", strTitle)
                If (Not hwnd.Equals(IntPtr.Zero)) Then
                    ' SC_CLOSE through WM_SYSCOMMAND closes the window the same way its title-bar
                    ' close command does.
                    SendMessage(hwnd, WM_SYSCOMMAND, SC_CLOSE, 0)
                End If
            Else
                MessageBox.Show("DXSpotter is still connected. Please disconnect it from the cluster first.")
            End If
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonConnect(ByVal sender As Object, ByVal e As EventArgs) Handles buttonConnect.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            Dim strCluster As String = textBoxCluster.Text
            ' An empty cluster field is refused before anything is sent.
            If strCluster.Length > 0 Then
                SendMessageToSpotter("Connect:" & strCluster)
            Else
                MessageBox.Show("Please select valid cluster callsign.")
            End If
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonDisconnect(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDisconnect.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            SendMessageToSpotter("Disconnect")
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    ''' <summary>
    ''' This handler and the next four each send one fixed command word, and the answer text appears
    ''' later in richTextBoxInfo.
    ''' </summary>
    Private Sub OnButtonGetAllText(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetText.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            SendMessageToSpotter("GetScreenText")
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonGetAllSpots(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetSpots.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            SendMessageToSpotter("GetSpots")
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonGetAnnounces(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetAnn.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            SendMessageToSpotter("GetAnnounces")
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonGetLast5DX(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetLast5.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            SendMessageToSpotter("GetLast5DX")
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonGetLast10DX(ByVal sender As Object, ByVal e As EventArgs) Handles buttonGetLast10.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            SendMessageToSpotter("GetLast10DX")
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

    Private Sub OnButtonSend(ByVal sender As Object, ByVal e As EventArgs) Handles buttonSend.Click
        Dim nIndex As Int32 = listBoxDXS.SelectedIndex
        If nIndex <> -1 Then
            Dim strMsg As String = textBoxMessage.Text
            ' The message text is sent even when empty, as "SendMessage:" with nothing after it.
            SendMessageToSpotter("SendMessage:" & strMsg)
        Else
            MessageBox.Show("DXSpotter is not running.")
        End If
    End Sub

End Class
