Imports System.Runtime.InteropServices
Imports System.Text
''' <summary>
''' Win32 clipboard access used to read the raw "HTML Format" data, which Windows Forms does not
''' return byte for byte.
''' </summary>
Public Module mdlPastFunction

    'OpenClipboard Function Definition
    '  BOOL OpenClipboard (
    '    HWND hWndNewOwner        // handle to owner window
    '  );
    <DllImport("user32.dll", EntryPoint:="OpenClipboard", SetLastError:=True)> _
    Public Function OpenClipboard(ByVal hWndNewOwner As IntPtr) As Boolean
    End Function

    'GetClipboardData Function Definition
    '  HANDLE GetClipboardData(
    '    UINT uFormat //clipboard format 
    '  );
    <DllImport("user32.dll", EntryPoint:="GetClipboardData", SetLastError:=True)> _
    Public Function GetClipboardData(ByVal uFormat As System.UInt32) As IntPtr
    End Function

    'CloseClipboard Function Definition
    '  BOOL CloseClipboard(VOID);
    <DllImport("user32.dll", EntryPoint:="CloseClipboard", SetLastError:=True)> _
    Public Function CloseClipboard() As Boolean
    End Function

    'RegisterClipboardFormatA Function Definition
    '  UINT RegisterClipboardFormat (
    '    LPCTSTR lpszFormat 
    '  );
    <DllImport("user32.dll", EntryPoint:="RegisterClipboardFormatA", SetLastError:=True)> _
    Public Function RegisterClipboardFormatA(ByVal lpszFormat As String) As System.UInt32
    End Function

    'IsClipboardFormatAvailable Function
    '  BOOL IsClipboardFormatAvailable(
    '    UINT uFormat 
    <DllImport("user32.dll", EntryPoint:="IsClipboardFormatAvailable", SetLastError:=True)> _
    Public Function IsClipboardFormatAvailable(ByVal format As System.UInt32) As Boolean
    End Function

    'GlobalLock function locks moveable memory object
    'and returns first byte
    <DllImport("kernel32.dll", EntryPoint:="GlobalLock", SetLastError:=True)> _
    Public Function GlobalLock(ByVal hMem As IntPtr) As IntPtr
    End Function

    'GlobalSize function returns size of the given global
    'memory block
    <DllImport("kernel32.dll", EntryPoint:="GlobalSize", SetLastError:=True)> _
    Public Function GlobalSize(ByVal hMem As IntPtr) As UInt32
    End Function

    'GlobalUnLock function unlocks the moveable memory object
    <DllImport("kernel32.dll", EntryPoint:="GlobalUnlock", SetLastError:=True)> _
    Public Function GlobalUnlock(ByVal hMem As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Returns the whole CF_HTML block decoded as UTF-8, with its header lines and offsets. Returns
    ''' "" when no HTML is on the clipboard. Returns Nothing if the clipboard cannot be opened or
    ''' its data cannot be read.
    ''' </summary>
    Public Function Get_Real_Data_From_Clipboard(ByVal intHandle As IntPtr) As String
        ' A failed step falls through to the next line, so the unlock and close still run after a
        ' failed copy.
        On Error Resume Next

        ' Registering a name that is already registered returns the same format id, so calling
        ' this on every read is harmless.
        Dim uiCF_HTML As UInt32 = RegisterClipboardFormatA("HTML Format")

        If IsClipboardFormatAvailable(uiCF_HTML) Then
            If OpenClipboard(intHandle) Then
                Dim hClipboard As IntPtr = GetClipboardData(uiCF_HTML)
                Dim ptrClipboard As IntPtr = GlobalLock(hClipboard)
                Dim ui32Size As UInt32 = GlobalSize(hClipboard)

                Dim btSize As Long = ui32Size
                ' GlobalSize gives the block size, which may exceed the data. The array also has
                ' one extra element, so a size of 100 gives 101 bytes, and the string can end in
                ' NUL characters.
                Dim byteClip(btSize) As Byte

                'Marshal.Copy(Source, Destination, Start Pointer, Length)
                Marshal.Copy(ptrClipboard, byteClip, 0, ui32Size)
                ' A step that failed, such as a copy from a handle the clipboard no longer holds,
                ' leaves its error number here.
                Dim bCopied As Boolean = (Err.Number = 0)

                ' The handle belongs to the clipboard. It is only unlocked here, not freed, and
                ' the clipboard is closed after the unlock.
                GlobalUnlock(hClipboard)
                CloseClipboard()

                '' Return clipboard, or Nothing when its data could not be read
                If Not bCopied Then Return Nothing
                Return Encoding.UTF8.GetString(byteClip)
            End If
        Else
            Return ""
        End If
    End Function
End Module
