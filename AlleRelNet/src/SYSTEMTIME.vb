Imports System.Runtime.InteropServices

Namespace AlleRel.Net
''' <summary>A date and time split into fields, as SafeNativeMethods.GetSystemTime fills it (UTC).</summary>
<StructLayout(LayoutKind.Sequential)>
Public Structure SYSTEMTIME
    Public wYear As Short
    Public wMonth As Short
    Public wDayOfWeek As Short
    Public wDay As Short
    Public wHour As Short
    Public wMinute As Short
    Public wSecond As Short
    Public wMilliseconds As Short
End Structure
End Namespace
