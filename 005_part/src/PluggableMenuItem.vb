''' <summary>
''' A MenuItem that also carries an assembly name, class name, plug-in type and check flag.
''' </summary>
Public Class PluggableMenuItem
	Inherits System.Windows.Forms.MenuItem
	Public AssemblyName As String
	Public ClassName As String
	Public PlugInType As CL4Lib.PlugInType
	Public CheckItem As Boolean = False
	Public Sub New(ByVal text As String, ByVal onClick As EventHandler)
		MyBase.New(text, onClick)
	End Sub
End Class
