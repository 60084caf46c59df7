Option Strict On
Option Explicit On


Namespace My

    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=.;Initial Catalog=enadb2000;Persist Security Info=True;User ID=sa;Password=YOUR_PA" &
            "SSWORD"),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString)>
        Public ReadOnly Property MyConnStr() As String
            Get
                Return CType(Me("MyConnStr"), String)
            End Get
        End Property

    End Class
End Namespace
