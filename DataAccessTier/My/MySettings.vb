Namespace My
    ''' <summary>
    ''' The settings of the data access tier. The defaults point at the MariaDB server that
    ''' db/start.sh starts on this machine; a host's config file may override them.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),
         Global.System.Configuration.DefaultSettingValueAttribute("Server=127.0.0.1;Port=3307;Database=accounting;User ID=accounting;Password=accounting")>
        Public ReadOnly Property ConnectionString() As String
            Get
                Return CType(Me("ConnectionString"), String)
            End Get
        End Property

        ''' <summary>The SQL Server connection of RightDataAccess.GetDataReader.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1;Initial Catalog=accounting;User ID=accounting;Password=accounting")>
        Public ReadOnly Property RightConnectionString() As String
            Get
                Return CType(Me("RightConnectionString"), String)
            End Get
        End Property
    End Class
End Namespace
