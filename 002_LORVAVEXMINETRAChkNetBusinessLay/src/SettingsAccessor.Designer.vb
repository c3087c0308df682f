Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Module SettingsAccessor

    <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
    Friend ReadOnly Property AppSettings() As Global.LORVAVEX.MINETRA.Chk_Net.BusinessLayer.My.MySettings
        Get
            Return Global.LORVAVEX.MINETRA.Chk_Net.BusinessLayer.My.MySettings.GetSharedSettings()
        End Get
    End Property
End Module
