Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's own start in a new folder of its own, as the start command runs it from its
''' output folder: the database made from the schema, the WMI computer files in "wmi".
''' </summary>
Module Program

    ''' <summary>A new empty current folder; with a database made from ServerStatus.sql unless told.</summary>
    Public Function NewFolder(Optional withDatabase As Boolean = True) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "serverstatus-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim schema As String = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Program).Assembly.Location), "ServerStatus.sql"))
        Environment.CurrentDirectory = folder
        If withDatabase Then Sql(schema)
        Return folder
    End Function

    ''' <summary>Runs SQL on the current folder's database, beside the program.</summary>
    Public Function Sql(text As String) As DataTable
        Using con As New SqliteConnection("Data Source=ServerStatus.mdb")
            con.Open()
            Using da As New SqliteDataAdapter(text, con)
                Dim dt As New DataTable
                da.Fill(dt)
                Return dt
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Starts the program as allgemein.main does, with a fresh main window; whenShown runs once the
    ''' window shows. The call returns when the window has closed.
    ''' </summary>
    Public Sub Start(Optional whenShown As Action = Nothing)
        ' The window of the previous start (or the module's first one) must not run on by its timer.
        MainForm.Timer_Run.Enabled = False
        MainForm = New Form1
        dt_eventlog = New DataTable
        dt_eventlog_AD = New DataTable
        dt_LoggedOnUser = New DataTable
        vdebug_modus = False
        v_db_zugriff_fehler = False
        vstart_time_akt = 0
        error_description = ""
        If whenShown IsNot Nothing Then AddHandler MainForm.Shown, Sub() whenShown()
        allgemein.main()
    End Sub

    ''' <summary>Starts the program and closes its window as soon as it shows.</summary>
    Public Sub StartAndClose(Optional whenShown As Action = Nothing)
        Start(Sub()
                  If whenShown IsNot Nothing Then whenShown()
                  MainForm.Close()
              End Sub)
    End Sub

End Module
