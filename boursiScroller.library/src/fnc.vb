' Shared helpers for the user interface: formatting signed values, loading images and fonts from
' files or from resources embedded in the executing assembly, opening alert windows, parsing color
' strings and reading a network adapter's MAC address through WMI. The only state is the cached
' assembly reference that getResource uses to look up manifest resources by name. Several helpers
' catch their own failures and return a fallback value instead of throwing.
Option Explicit On 
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.Management

Public Class fnc
    Private Shared fobj_assembly As Assembly = Assembly.GetExecutingAssembly

    Public Shared Function getFormattedValue(ByVal adbl_value As Double) As String
        ' Uses the current culture's decimal separator; a sign is added only for values above
        ' zero, so 1.234 gives "+1.23", -0.5 gives "-0.50" and 0 gives "0.00", while 0.001 gives
        ' "+0.00" because the test uses the unrounded value.
        Dim lcs_value As String = String.Format("{0:0.00}", adbl_value)
        If (adbl_value > 0) Then
            lcs_value = "+" & lcs_value
        End If

        Return lcs_value

    End Function

    Public Shared Sub readImage(ByRef aobj_image As Image, ByVal astr_imageFile As String)
        Try
            ' A relative name is resolved against the current directory; if loading it throws, an
            ' embedded resource with exactly the same name is used instead, and a failure there
            ' reaches the caller.
            aobj_image = Image.FromFile(astr_imageFile)
        Catch ex As Exception
            aobj_image = Image.FromStream(getResource(astr_imageFile))
        End Try

    End Sub
    Public Shared Function getResource(ByVal astr_fileName As String) As Stream
        Return fobj_assembly.GetManifestResourceStream(astr_fileName)
    End Function


    Public Shared Sub showForm(ByVal aobj_control As UserControl)
        ' Any exception from building or showing the form is discarded, and clearing the local
        ' reference afterwards does not close the form that is already shown.
        Try

            Dim lcl_form As New formAlert

            lcl_form.addControl(aobj_control)


            lcl_form.Text = constants.SIMPLE_TITLE

            lcl_form.Show()
            lcl_form = Nothing
        Catch

        End Try
    End Sub

    Public Shared Sub showForm(ByVal astr_text As String)
        Try
            Dim lcl_form As New formAlert
            lcl_form.caption = astr_text


            lcl_form.Text = constants.SIMPLE_TITLE

            lcl_form.Show()
            lcl_form = Nothing
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Each named resource is read into a byte buffer, copied into unmanaged memory, added to the
    ''' returned collection and also registered with AddFontMemResourceEx, one pass per name.
    ''' </summary>
    Public Shared Function getFont(ByVal FontResource() As String) As System.Drawing.Text.PrivateFontCollection

        Dim pfcFonts As New System.Drawing.Text.PrivateFontCollection
        Dim intCount As Integer

        '// charge la resource....
        For intCount = 0 To FontResource.GetUpperBound(0)

            ' A name that matches no resource leaves objFonts as Nothing, so reading its Length
            ' below throws and getFont fails.
            Dim objFonts As Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(FontResource(intCount))
            Dim objByte(CInt(objFonts.Length)) As Byte
            objFonts.Read(objByte, 0, CInt(objFonts.Length))
            objFonts.Close()
            Dim ptrFonts As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * objByte.Length)
            Marshal.Copy(objByte, 0, ptrFonts, objByte.Length)
            pfcFonts.AddMemoryFont(ptrFonts, objByte.Length)
            Dim lngFont As Integer = 1
            win32.AddFontMemResourceEx(ptrFonts, objByte.Length, 0, lngFont)
            ' The collection reads its fonts from this memory for as long as it is used, so the
            ' memory is not freed here.

        Next

        Return pfcFonts
    End Function

    Public Shared Function parseColor(ByVal astr_color As String) As Color
        Dim lcol_col As Color = Color.Empty
        Try
            ' A bare hex string such as "FF0000" gets a second attempt as "#FF0000"; if both
            ' attempts throw, Color.Empty is returned.
            lcol_col = ColorTranslator.FromHtml(astr_color)
        Catch
            Try
                lcol_col = ColorTranslator.FromHtml("#" & astr_color)
            Catch
            End Try
        End Try
        Return lcol_col
    End Function

    Public Shared Function getMacAddress() As String
        Dim lcs_macAddress As String = "" 'si jamais

        Try
            Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim objMOC As ManagementObjectCollection = mc.GetInstances()

            ' Every IP-enabled adapter overwrites the result, so the last one enumerated wins;
            ' with none, or on any WMI error, the empty string is returned.
            For Each objMO As ManagementObject In objMOC
                If CBool(objMO("IPEnabled")) = True Then _
                lcs_macAddress = objMO("MacAddress").ToString()
            Next objMO
            objMOC.Dispose()
            mc.Dispose()

   
        Catch
          
        End Try


        Return lcs_macAddress


    End Function

End Class
