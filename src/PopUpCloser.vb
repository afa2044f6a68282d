Module PopUpCloser
    '
    '   Module to close license borrowed dialog which appeared frequently in the computer lab
    '
    '   Variables to report to calling program
    Public cnt As Integer '   number of dialogs which have been closed by this program

    '   Windows API stuff
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hWnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hWnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Function apiGetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function apiGetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    '   constants
    Private Const WM_CLOSE As Integer = &H10
    Private Const mcGWCHILD As Short = 5
    Private Const mcGWHWNDNEXT As Short = 2
    Private Const mcGWLSTYLE As Short = (-16)
    Private Const mcWSVISIBLE As Integer = &H10000000
    Private Const mconMAXLEN As Short = 255
    Private Const GW_OWNER As Short = 4
    Private Const BM_CLICK As Integer = &HF5


    Public Sub ClosePopUps()
        On Error Resume Next

        Dim hDeskTopWindow As Integer
        Dim hwnd As Integer
        Dim hwndownerx As Integer
        Dim sCaption As String
        Dim sClass As String
        Dim iStyle As Integer
        Dim msg As String = String.Empty
        Dim title As String = String.Empty

        hDeskTopWindow = apiGetDesktopWindow()
        hwnd = GetWindow(hDeskTopWindow, mcGWCHILD)

        While hwnd
            sCaption = fGetCaption(hwnd)
            If (sCaption <> "") Then
                '   if we have a caption read for this window, then check to see if is license borrowed window
                If (sCaption.StartsWith("License Borrowed")) Then
                    Call SendMessage(hwnd, WM_CLOSE, 0, 0)  '   close the specific "License borrowed dialog"
                    cnt = cnt + 1   '   increment count
                End If
            End If
            hwnd = GetWindow(hwnd, mcGWHWNDNEXT)
        End While
    End Sub

    Private Function fGetCaption(ByRef hwnd As Integer) As String
        Dim sTemp As String = New String(Chr(0), 254)
        Dim fResult As Short
        fResult = GetWindowText(hwnd, sTemp, mconMAXLEN)
        fGetCaption = ""
        If (fResult > 0) Then fGetCaption = Microsoft.VisualBasic.Left$(sTemp, fResult)
    End Function

End Module
