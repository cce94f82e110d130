Imports System.Windows

''' <summary>
''' Partial class joined with the App.xaml markup, which opens MainWindow at startup.
''' </summary>
Class Application

	' Application-level events, such as Startup, Exit, and DispatcherUnhandledException
	' can be handled in this file.

End Class
