Imports System.Runtime.InteropServices

''' <summary>
''' Sends the bytes of a file unchanged to a Windows printer through the spooler (winspool), as a
''' RAW document.
''' </summary>
Public Class RawPrinterHelper
    ''' <summary>
    ''' Mirrors the native level-1 document record field for field and in the same order, each
    ''' string marshalled as an ANSI pointer, so the three fields must keep this order; pOutputFile
    ''' is never set and goes across as a null pointer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Private Class DOCINFOA
        <MarshalAs(UnmanagedType.LPStr)> Public pDocName As String
        <MarshalAs(UnmanagedType.LPStr)> Public pOutputFile As String
        <MarshalAs(UnmanagedType.LPStr)> Public pDataType As String
    End Class

    <DllImport("winspool.Drv", EntryPoint:="OpenPrinterA", SetLastError:=True, CharSet:=CharSet.Ansi)>
    Private Shared Function OpenPrinter(<MarshalAs(UnmanagedType.LPStr)> ByVal szPrinter As String, ByRef hPrinter As IntPtr, ByVal pd As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", SetLastError:=True)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Level 1 tells the spooler that di is the level-1 record above, and its RAW data type has the
    ''' spooler pass the bytes to the printer without rendering them.
    ''' </summary>
    <DllImport("winspool.Drv", EntryPoint:="StartDocPrinterA", SetLastError:=True, CharSet:=CharSet.Ansi)>
    Private Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal level As Integer, <[In]()> ByVal di As DOCINFOA) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="EndDocPrinter", SetLastError:=True)>
    Private Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="StartPagePrinter", SetLastError:=True)>
    Private Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="EndPagePrinter", SetLastError:=True)>
    Private Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Takes an unmanaged pointer rather than a Byte array, which is why the file is copied into
    ''' CoTaskMem first; dwWritten returns how many bytes the spooler accepted.
    ''' </summary>
    <DllImport("winspool.Drv", EntryPoint:="WritePrinter", SetLastError:=True)>
    Private Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal pBytes As IntPtr, ByVal dwCount As Integer, ByRef dwWritten As Integer) As Boolean
    End Function

    ''' <summary>
    ''' False when the printer cannot be opened or the spooler does not take the whole file.
    ''' </summary>
    Public Shared Function SendFileToPrinter(ByVal szPrinterName As String, ByVal szFileName As String, ByVal szDocName As String) As Boolean
        Dim arrBytes() As Byte = IO.File.ReadAllBytes(szFileName)
        Dim hPrinter As IntPtr = IntPtr.Zero
        Dim di As New DOCINFOA With {.pDocName = szDocName, .pDataType = "RAW"}
        Dim dwWritten As Integer = 0
        Dim bSuccess As Boolean = False
        ' Each End or Close call runs only when its matching Open or Start call succeeded, and
        ' they run in reverse order: page, then document, then printer.
        If OpenPrinter(szPrinterName, hPrinter, IntPtr.Zero) Then
            If StartDocPrinter(hPrinter, 1, di) Then
                If StartPagePrinter(hPrinter) Then
                    Dim pBytes As IntPtr = Marshal.AllocCoTaskMem(arrBytes.Length)
                    Marshal.Copy(arrBytes, 0, pBytes, arrBytes.Length)
                    ' Both halves must hold: for a 1,000-byte file that the spooler reports as 800
                    ' bytes written, the result is False even though WritePrinter returned True.
                    bSuccess = WritePrinter(hPrinter, pBytes, arrBytes.Length, dwWritten) And dwWritten = arrBytes.Length
                    Marshal.FreeCoTaskMem(pBytes)
                    EndPagePrinter(hPrinter)
                End If
                ' EndDocPrinter still runs when StartPagePrinter failed, closing the document that
                ' was started, and a failing end turns an otherwise good write into False.
                bSuccess = EndDocPrinter(hPrinter) And bSuccess
            End If
            ClosePrinter(hPrinter)
        End If
        Return bSuccess
    End Function
End Class
