Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Works with Windows XP and XP SP2 specifics 
''' </summary>
''' <remarks></remarks>
Public Class FlashWindow

#Region "Fields, Properties, Constants and Structures, Ennumerations"

    ''' <summary>
    ''' Sequential layout keeps the fields in the order the native FLASHWINFO expects.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure FLASHWINFO
        Public cbSize As UInteger
        Public hwnd As IntPtr
        Public dwFlags As UInteger
        Public uCount As UInteger
        Public dwTimeOut As UInteger
    End Structure

    ' Stop flashing. The system restores the window to its original 
    ' state. 
    Public Const FLASHW_STOP As UInteger = 0

    ' Flash both title and button area.
    Public Const FLASHW_CAPTION As UInteger = 1

    ' Flash the task bar.
    Public Const FLASHW_TRAY As UInteger = 2

    ' Flash both title and task bar.
    Public Const FLASHW_ALL As UInteger = 3

    ' Flash continuously, until the FLASHW_STOP flag is set.
    Public Const FLASHW_TIMER As UInteger = 4

    ' Flash continuously, until a new MDI child window is selected, 
    ' until the window containing the MDI child is selected, 
    ' or the FLASHW_STOP flag is set.
    Public Const FLASHW_TIMERNOFG As UInteger = 12


#End Region

#Region "Imports"

    ''' <summary>
    ''' The returned Boolean reports the window's state before the call. It does not report success,
    ''' and it is ignored here.
    ''' </summary>
    Private Declare Ansi Function FlashWindowEx Lib "user32.dll" Alias "FlashWindowEx" _
        (ByRef pwfi As FLASHWINFO) As Boolean

#End Region

#Region "Form Methods"

    ''' <summary>
    ''' Flashes caption and taskbar button UInteger.MaxValue times. Returns False only when an
    ''' exception is thrown.
    ''' </summary>
    Public Function Flash(ByVal form As Form) As Boolean
        Try
            ' A timeout of 0 makes the flash rate follow the cursor blink rate.
            Dim info As FLASHWINFO = create_FLASHWINFO(form.Handle, FLASHW_ALL, UInteger.MaxValue, 0)
            FlashWindowEx(info)
            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function


    ''' <summary>
    ''' Flashes the form count times, then stops.
    ''' </summary>
    Public Function Flash(ByVal form As Form, ByVal count As UInteger) As Boolean
        Try
            Dim info As FLASHWINFO = create_FLASHWINFO(form.Handle, FLASHW_ALL, count, 0)
            FlashWindowEx(info)
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

#End Region

#Region "Window Methods"

    Public Function Flash(ByVal hwnd As IntPtr) As Boolean
        Try
            Dim info As FLASHWINFO = create_FLASHWINFO(hwnd, FLASHW_ALL, UInteger.MaxValue, 0)
            FlashWindowEx(info)
            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    Public Function Flash(ByVal hwnd As IntPtr, ByVal count As UInteger) As Boolean
        Try
            Dim info As FLASHWINFO = create_FLASHWINFO(hwnd, FLASHW_ALL, count, 0)
            FlashWindowEx(info)
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' cbSize must equal the marshalled size of the structure, or the native call rejects it.
    ''' </summary>
    Private Function Create_FLASHWINFO(ByVal handle As IntPtr, ByVal flags As UInteger, ByVal count As UInteger, ByVal timeout As UInteger)
        Dim info As FLASHWINFO = New FLASHWINFO()
        info.cbSize = Convert.ToUInt32(Marshal.SizeOf(info))
        info.hwnd = handle
        info.dwFlags = flags
        info.uCount = count
        info.dwTimeOut = timeout

        Return info
    End Function

#End Region

End Class
