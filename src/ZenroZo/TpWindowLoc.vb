' Finds a screen point once, when the class is first used, from a child window of the current
' process's main window, and exposes it as the shared Tp_Point. Child handles are gathered through
' EnumChildWindows, whose callback appends each handle to a list passed in through a GCHandle.
' Their titles are then compared with a target title, and a fixed fallback title is also accepted.
' The matching window's right and top edges become the point.
Imports System.Drawing
Imports System.Text
Imports System.Runtime.InteropServices

Namespace ZenroZo
Public Class TpWindowLoc

    '获取窗体位置
    Public Shared Tp_Point As Point = TpGetProgramWindowInfo()

    ''' <summary>
    ''' The default value has BolValid False, which is what MainWindowCrawl returns when no title
    ''' matches.
    ''' </summary>
    Public Structure hWndCatch
        Dim BolValid As Boolean
        Dim Handle As IntPtr
        Dim Title As String
    End Structure

    ''' <summary>
    ''' Field order Left, Top, Right, Bottom matches the Win32 RECT layout that GetWindowRect fills
    ''' by reference.
    ''' </summary>
    Public Structure RECT
        Public ReadOnly Left As Integer
        Public ReadOnly Top As Integer
        Public ReadOnly Right As Integer
        Public ReadOnly Bottom As Integer
    End Structure

    ''' <summary>
    ''' Matches the EnumChildWindows callback signature; returning True lets enumeration continue.
    ''' </summary>
    Private Delegate Function ChildWindowProc(ByVal Handle As IntPtr, ByVal Parameter As IntPtr) As Boolean

    '主窗口下级窗口枚举，现为获取窗体右上角位置，用于初始窗体不会跳动及显示于右上角（静态函数）
    Private Shared Function TpGetProgramWindowInfo(Optional ByVal WindowTitle As String = "刀路") As Point

        Dim Location As Point = Nothing
        Dim Wins As RECT = Nothing

        Try

            ' MainWindowHandle is IntPtr.Zero when the process has no main window, and
            ' MainWindowCrawl then reports nothing found.
            Dim Found As hWndCatch = MainWindowCrawl(Process.GetCurrentProcess.MainWindowHandle, WindowTitle, True)

            If Found.BolValid Then GetWindowRect(Found.Handle, Wins)

            ' With no match Wins stays zeroed, giving (0,0); an X over 1000 is replaced by 20, so
            ' a right edge of 1600 yields X 20.
            Location.X = Wins.Right
            Location.Y = Wins.Top

            '如遇错误，则赋予一个定值
            If Location.X > 1000 Then Location.X = 20

        Catch ex As Exception

        End Try

        Return Location

    End Function


    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function EnumChildWindows(ByVal Handle As IntPtr, ByVal Callback As ChildWindowProc, ByVal Parameter As IntPtr) As Boolean
    End Function

    Private Shared Function EnumerateChildWindows(ByVal WindowHandle As IntPtr) As IntPtr()
        Dim ChildrenList As New List(Of IntPtr)
        ' The GCHandle lets the managed list travel through native code as an IntPtr and be
        ' recovered in TpEnumWindow; Finally frees it even if enumeration throws.
        Dim ListHandle As GCHandle = GCHandle.Alloc(ChildrenList)
        Try
            EnumChildWindows(WindowHandle, New ChildWindowProc(AddressOf TpEnumWindow), GCHandle.ToIntPtr(ListHandle))
        Finally
            If ListHandle.IsAllocated Then ListHandle.Free()
        End Try
        Return ChildrenList.ToArray()
    End Function

    Private Shared Function TpEnumWindow(ByVal Hwnd As IntPtr, ByVal Parameter As IntPtr) As Boolean
        ' Turns the IntPtr parameter back into the list allocated by EnumerateChildWindows.
        Dim ListHandle As GCHandle = GCHandle.FromIntPtr(Parameter)
        Dim ChildrenList As List(Of IntPtr) = DirectCast(ListHandle.Target, List(Of IntPtr))
        If ChildrenList Is Nothing Then
            Throw New Exception("Invalid list pointer.")
        End If
        ChildrenList.Add(Hwnd)
        ' Returning True keeps enumeration going, so every descendant window is collected.
        Return True
    End Function


    <DllImport("user32.dll")>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function

    Private Shared Function MainWindowCrawl(ByVal mainWindowHandle As IntPtr, ByVal WindowTitle As String, Optional ByVal MatchDefaultTitle As Boolean = False) As hWndCatch

        Dim Found As hWndCatch = Nothing
        Try

            If Not mainWindowHandle = IntPtr.Zero Then

                Dim Windows() As IntPtr = EnumerateChildWindows(mainWindowHandle)

                For Each Win As IntPtr In Windows

                    Dim Title As String = GetWindowTitle(Win)

                    If Not String.IsNullOrEmpty(Title) Then

                        ' The comparison is exact and case-sensitive, and the first window in
                        ' enumeration order matching either title wins, so an earlier
                        ' fallback-title window beats a later exact match.
                        If Title = WindowTitle Then
                            Found.BolValid = True
                            Found.Handle = Win
                            Found.Title = Title
                            Exit For
                        ElseIf MatchDefaultTitle AndAlso Title = "Mastercam 2020" Then
                            Found.BolValid = True
                            Found.Handle = Win
                            Found.Title = Title
                            Exit For
                        End If

                    End If

                Next

            End If

        Catch ex As Exception

        End Try

        Return Found

    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetWindowTextLength(ByVal WindowHandle As IntPtr) As Int32
    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetWindowText(ByVal WindowHandle As IntPtr, ByVal WindowText As StringBuilder, ByVal MaxTextLength As Int32) As Int32
    End Function

    Private Shared Function GetWindowTitle(ByVal WindowHandle As IntPtr) As String

        Dim strTitle As String = String.Empty

        Try

            Dim Length As Int32 = GetWindowTextLength(WindowHandle)

            If Length > 0 Then

                ' The buffer holds 256 characters, so longer titles come back truncated and can no
                ' longer match exactly; Length only decides whether text is read.
                Dim Text As New StringBuilder(256)

                GetWindowText(WindowHandle, Text, Text.Capacity)

                strTitle = Text.ToString()

            End If

        Catch ex As Exception

        End Try

        ' Returns an empty string when the window has no text or the call throws.
        Return strTitle

    End Function

End Class
End Namespace
