Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the project resources (My Project\Resources.resx, manifest name
    ''' ELSALIN.Resources). The config-table memory maps and the Taylor table are read by name
    ''' through ResourceManager.GetString.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ELSALIN.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property connected() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("connected", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property not_connected() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("not_connected", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property alert_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alert_16x16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property device_ok_016x016() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("device_ok_016x016", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property device_error_016x016() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("device_error_016x016", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReloadNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReloadNew", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ConfigureNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ConfigureNew", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LoadgInst() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LoadgInst", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Password() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Password", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("edit", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChangeLog_100R_ClearEventLog() As String
            Get
                Return ResourceManager.GetString("ChangeLog_100R_ClearEventLog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChangeLog_JUST868_Install() As String
            Get
                Return ResourceManager.GetString("ChangeLog_JUST868_Install", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ChangeLog_JUST868_ReadComplete() As String
            Get
                Return ResourceManager.GetString("ChangeLog_JUST868_ReadComplete", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
