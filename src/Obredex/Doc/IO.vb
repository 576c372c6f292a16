Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace Obredex.Doc
''' <summary>Dosya işlemleri için kullanılan sınıf</summary>
Public Class IO

    ''' <summary>
    ''' Sequential layout with fixed 260 and 80 character buffers lets SHGetFileInfo fill this
    ''' structure in place.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SHFILEINFO
        Public IconHandle As IntPtr
        Public IconIndex As Integer
        Public Attributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public DisplayString As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public TypeName As String
    End Structure

    ''' <summary>
    ''' Auto picks the matching character-set entry point and marshals the strings to match it.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "Shell32.dll" (ByVal path As String, ByVal attributes As Integer, ByRef info As SHFILEINFO, ByVal infoSize As Integer, ByVal flags As Integer) As IntPtr
    Private Declare Function DestroyIcon Lib "User32.dll" (ByVal handle As IntPtr) As Boolean
    ''' <summary>Dosya için Bitmap Resim Dönüştürür ve döndürür.</summary>
    ''' <param name="path">Dosya adı</param>
    ''' <returns></returns>
    Public Function Dosyabitmap(path As String) As Image
        Try
            ' In VB a Nothing path also equals "", so null, empty, missing files and any failure
            ' all return the InvalidFile image.
            If path = "" Then Return My.Resources.InvalidFile
            If My.Computer.FileSystem.FileExists(path) Then
                Using ikon = GetShellIcon(path)
                    Return ikon.ToBitmap()
                End Using
            Else
                Return My.Resources.InvalidFile
            End If
        Catch ex As Exception
            Return My.Resources.InvalidFile

        End Try

    End Function
    ''' <summary>Dosya için Icon dosyası oluşturur ve döndürür.</summary>
    ''' <param name="path">Dosya adı</param>
    ''' <returns></returns>
    Public Function GetShellIcon(path As String) As Icon
        Dim info As New SHFILEINFO
        Dim iconPtr = SHGetFileInfo(path, 0, info, Marshal.SizeOf(info), &H100)

        ' A zero return means the shell gave no icon, and the handle in info must not be used.
        If iconPtr = IntPtr.Zero Then
            Throw New ApplicationException("Could not retrieve icon")
        End If

        ' Reflection calls Icon's non-public constructor that takes a native icon handle. That
        ' Icon does not own the shell's handle, so a copy that owns its own is returned for the
        ' caller to dispose, and the shell's handle is destroyed here.
        Dim types() As Type = {GetType(IntPtr)}
        Dim params() As Object = {info.IconHandle}
        Using ikon As Icon = GetType(Icon).GetConstructor(
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
        Nothing, types, Nothing).Invoke(params)
            GetShellIcon = CType(ikon.Clone(), Icon)
        End Using
        DestroyIcon(info.IconHandle)
    End Function
End Class
End Namespace
