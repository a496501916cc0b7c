' Starts the application with this form and, once it loads, loads plugins from the working
' directory before setting httpThread. Plugins load only when scroller reports no error and has
' xml. Each *.plugin.dll file yields an instance of the class named after its prefix, built with
' scroller as constructor argument and stored in scroller.plugins under that name.
#Region "Imports"
Imports System
Imports System.Xml
Imports System.Drawing
Imports System.Reflection
Imports System.IO
Imports boursiScroller.library
#End Region

Partial Public Class main

#Region "Sub Main"
    <STAThread()> _
    Public Overloads Shared Sub Main()
        Application.Run(New main())
    End Sub
#End Region

#Region "Instanciations"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "InitializePlugins"
    Protected Sub initPlugins()

        Dim constArgs() As Object
        Dim plugin As boursiScrollerPlugin
        Try
            Dim pluginFiles() As String = System.IO.Directory.GetFiles(".", "*.plugin.dll")
            Dim fi As System.Collections.IEnumerator = pluginFiles.GetEnumerator()
            While fi.MoveNext
                Dim pluginName As String
                Try
                    ' The file "./quotes.plugin.dll" yields "quotes". That name is used to load
                    ' the file and as the class name to create, so the class must carry the file's
                    ' prefix.
                    pluginName = Path.GetFileName(fi.Current.ToString).Replace(".plugin.dll", "")
                    Dim pluginAssembly As [Assembly] = [Assembly].LoadFrom(pluginName & ".plugin.dll")
                    ' The plugin class needs a constructor taking the scroller as its only
                    ' argument, and CreateInstance ignores case in the class name.
                    constArgs = New Object(0) {scroller}
                    plugin = pluginAssembly.CreateInstance(pluginName, True, BindingFlags.Default, Nothing, constArgs, Nothing, Nothing)
                    scroller.plugins.Add(pluginName, plugin)
                Catch ex As Exception
                    Dim message As String
                    ' A plugin constructor's failure arrives wrapped in a
                    ' TargetInvocationException, so the inner message is the useful one.
                    If ex.InnerException Is Nothing Then
                        message = ex.Message
                    Else
                        message = ex.InnerException.Message
                    End If
                    ' Each failure overwrites errorMessage, so only the last failing plugin's
                    ' message remains, and the loop goes on to the next file.
                    scroller.errorMessage = String.Format("ERROR - Plugin {0} : {1}", pluginName, message)
                End Try
            End While
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Main_Load"
    Private Sub main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not scroller.hasError And Not scroller.xml Is Nothing Then
            'Initialise les plugins
            initPlugins()
            httpThread = True
        End If
    End Sub
#End Region

End Class
