Imports System.Runtime.InteropServices

Namespace AlleRel.Net
''' <summary>
''' Byte reads and writes of parallel port registers through the InpOut driver (inpout32.dll, or
''' inpoutx64.dll in a 64-bit process). Without the driver the calls throw DllNotFoundException and
''' IsInpOutDriverOpen gives 0.
''' </summary>
Module ParallelPortIO

    <DllImport("inpout32.dll", EntryPoint:="Inp32")>
    Private Function Inp32(ByVal portAddress As Short) As Short
    End Function

    <DllImport("inpout32.dll", EntryPoint:="Out32")>
    Private Sub Out32(ByVal portAddress As Short, ByVal data As Short)
    End Sub

    <DllImport("inpout32.dll", EntryPoint:="IsInpOutDriverOpen")>
    Private Function IsInpOutDriverOpen32() As Integer
    End Function

    <DllImport("inpoutx64.dll", EntryPoint:="Inp32")>
    Private Function Inp64(ByVal portAddress As Short) As Short
    End Function

    <DllImport("inpoutx64.dll", EntryPoint:="Out32")>
    Private Sub Out64(ByVal portAddress As Short, ByVal data As Short)
    End Sub

    <DllImport("inpoutx64.dll", EntryPoint:="IsInpOutDriverOpen")>
    Private Function IsInpOutDriverOpen64() As Integer
    End Function

    ''' <summary>
    ''' Reads the register at the I/O address.
    ''' </summary>
    Public Function vbi(ByVal portAddress As Integer) As Byte
        Dim value As Short = If(Environment.Is64BitProcess, Inp64(CShort(portAddress)), Inp32(CShort(portAddress)))
        Return CByte(value And &HFF)
    End Function

    ''' <summary>
    ''' Writes a byte to the register at the I/O address.
    ''' </summary>
    Public Sub vbo(ByVal portAddress As Integer, ByVal value As Integer)
        If Environment.Is64BitProcess Then
            Out64(CShort(portAddress), CShort(value And &HFF))
        Else
            Out32(CShort(portAddress), CShort(value And &HFF))
        End If
    End Sub

    ''' <summary>
    ''' Nonzero when the port driver is loaded (it needs administrator rights once).
    ''' </summary>
    Public Function IsInpOutDriverOpen() As Integer
        Try
            Return If(Environment.Is64BitProcess, IsInpOutDriverOpen64(), IsInpOutDriverOpen32())
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return 0
        End Try
    End Function

End Module
End Namespace
