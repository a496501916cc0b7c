''' <summary>
''' Imports the GDI call that registers fonts from a memory buffer, reporting how many were added
''' through pcFonts.
''' </summary>
Friend Module win32
    <System.Runtime.InteropServices.DllImport("Gdi32.dll", EntryPoint:="AddFontMemResourceEx", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Public Function AddFontMemResourceEx(ByVal pbFont As IntPtr, ByVal cbFont As Integer, ByVal pdv As Integer, ByRef pcFonts As Integer) As IntPtr
    End Function
End Module
