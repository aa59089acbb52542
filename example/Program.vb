' The start of the example: does the host program's part. It opens the database, shows the host window
' with the sample drawing and the plug-in from GarlaRen.dll, and keeps the session between starts.
Imports System.Configuration
Imports System.IO
Imports TORTERIO
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

Module Program
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Dim settings = ConfigurationManager.AppSettings
        Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
        PlugInManager.AppDataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), settings("AppDataPath"))
        Directory.CreateDirectory(PlugInManager.AppDataPath)

        Dim ds As New TORTERIODataSource(Path.Combine(PlugInManager.AppDataPath, settings("Database")))
        If ds.RunQuery("SELECT name FROM sqlite_master WHERE type = 'table' AND name = 'T_FM_PROPERTYCOLOR'").Rows.Count = 0 Then
            ds.ExcecuteNonQuery(File.ReadAllText(Path.Combine(baseDir, "T_FM_PROPERTYCOLOR.sql")))
        End If
        XMLProject.ActiveProject.DefaultDataSource = ds

        Dim manager = PlugInManager.Instance
        manager.SecurityProvider.GroupLevel = CInt(settings("GroupLevel"))
        Dim collector As New DataCollector
        manager.RegisterPlugIn(collector, "GarlaRen.DRARALIODataCollector")
        manager.RegisterPlugIn(collector, "GarlaRen.LROOEDataCollector")

        Dim host As New HostWindow(manager) With {.SessionFile = Path.Combine(PlugInManager.AppDataPath, "session.txt")}
        For Each plugIn In manager.LoadPlugIns(Path.Combine(baseDir, "GarlaRen.dll"))
            host.AddPlugIn(plugIn)
        Next
        host.OpenDrawing(Path.Combine(baseDir, settings("Drawing")))
        Application.Run(host)
    End Sub
End Module
