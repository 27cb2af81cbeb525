Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.3.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OutputFolder() As String
            Get
                Return CType(Me("OutputFolder"),String)
            End Get
            Set
                Me("OutputFolder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property AnsiString_cs() As String
            Get
                Return CType(Me("AnsiString_cs"),String)
            End Get
            Set
                Me("AnsiString_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property String_cs() As String
            Get
                Return CType(Me("String_cs"),String)
            End Get
            Set
                Me("String_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property StringFixedLength_cs() As String
            Get
                Return CType(Me("StringFixedLength_cs"),String)
            End Get
            Set
                Me("StringFixedLength_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property AnsiStringFixedLength_cs() As String
            Get
                Return CType(Me("AnsiStringFixedLength_cs"),String)
            End Get
            Set
                Me("AnsiStringFixedLength_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("byte[]")>  _
        Public Property Binary_cs() As String
            Get
                Return CType(Me("Binary_cs"),String)
            End Get
            Set
                Me("Binary_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("byte")>  _
        Public Property Byte_cs() As String
            Get
                Return CType(Me("Byte_cs"),String)
            End Get
            Set
                Me("Byte_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("bool")>  _
        Public Property Boolean_cs() As String
            Get
                Return CType(Me("Boolean_cs"),String)
            End Get
            Set
                Me("Boolean_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("decimal")>  _
        Public Property Currency_cs() As String
            Get
                Return CType(Me("Currency_cs"),String)
            End Get
            Set
                Me("Currency_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("decimal")>  _
        Public Property Decimal_cs() As String
            Get
                Return CType(Me("Decimal_cs"),String)
            End Get
            Set
                Me("Decimal_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTime")>  _
        Public Property Date_cs() As String
            Get
                Return CType(Me("Date_cs"),String)
            End Get
            Set
                Me("Date_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTime")>  _
        Public Property DateTime_cs() As String
            Get
                Return CType(Me("DateTime_cs"),String)
            End Get
            Set
                Me("DateTime_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTime")>  _
        Public Property DateTime2_cs() As String
            Get
                Return CType(Me("DateTime2_cs"),String)
            End Get
            Set
                Me("DateTime2_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTimeOffset")>  _
        Public Property DateTimeOffset_cs() As String
            Get
                Return CType(Me("DateTimeOffset_cs"),String)
            End Get
            Set
                Me("DateTimeOffset_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("double")>  _
        Public Property Double_cs() As String
            Get
                Return CType(Me("Double_cs"),String)
            End Get
            Set
                Me("Double_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("int")>  _
        Public Property Int16_cs() As String
            Get
                Return CType(Me("Int16_cs"),String)
            End Get
            Set
                Me("Int16_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("int")>  _
        Public Property Single_cs() As String
            Get
                Return CType(Me("Single_cs"),String)
            End Get
            Set
                Me("Single_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("int")>  _
        Public Property Int32_cs() As String
            Get
                Return CType(Me("Int32_cs"),String)
            End Get
            Set
                Me("Int32_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("long")>  _
        Public Property Int64_cs() As String
            Get
                Return CType(Me("Int64_cs"),String)
            End Get
            Set
                Me("Int64_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Guid")>  _
        Public Property Guid_cs() As String
            Get
                Return CType(Me("Guid_cs"),String)
            End Get
            Set
                Me("Guid_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TimeSpan")>  _
        Public Property Time_cs() As String
            Get
                Return CType(Me("Time_cs"),String)
            End Get
            Set
                Me("Time_cs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property AnsiString_vb() As String
            Get
                Return CType(Me("AnsiString_vb"),String)
            End Get
            Set
                Me("AnsiString_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property String_vb() As String
            Get
                Return CType(Me("String_vb"),String)
            End Get
            Set
                Me("String_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property StringFixedLength_vb() As String
            Get
                Return CType(Me("StringFixedLength_vb"),String)
            End Get
            Set
                Me("StringFixedLength_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("string")>  _
        Public Property AnsiStringFixedLength_vb() As String
            Get
                Return CType(Me("AnsiStringFixedLength_vb"),String)
            End Get
            Set
                Me("AnsiStringFixedLength_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Byte()")>  _
        Public Property Binary_vb() As String
            Get
                Return CType(Me("Binary_vb"),String)
            End Get
            Set
                Me("Binary_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("byte")>  _
        Public Property Byte_vb() As String
            Get
                Return CType(Me("Byte_vb"),String)
            End Get
            Set
                Me("Byte_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("boolean")>  _
        Public Property Boolean_vb() As String
            Get
                Return CType(Me("Boolean_vb"),String)
            End Get
            Set
                Me("Boolean_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("decimal")>  _
        Public Property Currency_vb() As String
            Get
                Return CType(Me("Currency_vb"),String)
            End Get
            Set
                Me("Currency_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("decimal")>  _
        Public Property Decimal_vb() As String
            Get
                Return CType(Me("Decimal_vb"),String)
            End Get
            Set
                Me("Decimal_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTime")>  _
        Public Property Date_vb() As String
            Get
                Return CType(Me("Date_vb"),String)
            End Get
            Set
                Me("Date_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTime")>  _
        Public Property DateTime_vb() As String
            Get
                Return CType(Me("DateTime_vb"),String)
            End Get
            Set
                Me("DateTime_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTime")>  _
        Public Property DateTime2_vb() As String
            Get
                Return CType(Me("DateTime2_vb"),String)
            End Get
            Set
                Me("DateTime2_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DateTimeOffset")>  _
        Public Property DateTimeOffset_vb() As String
            Get
                Return CType(Me("DateTimeOffset_vb"),String)
            End Get
            Set
                Me("DateTimeOffset_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("double")>  _
        Public Property Double_vb() As String
            Get
                Return CType(Me("Double_vb"),String)
            End Get
            Set
                Me("Double_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("integer")>  _
        Public Property Int16_vb() As String
            Get
                Return CType(Me("Int16_vb"),String)
            End Get
            Set
                Me("Int16_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("integer")>  _
        Public Property Single_vb() As String
            Get
                Return CType(Me("Single_vb"),String)
            End Get
            Set
                Me("Single_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("integer")>  _
        Public Property Int32_vb() As String
            Get
                Return CType(Me("Int32_vb"),String)
            End Get
            Set
                Me("Int32_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("long")>  _
        Public Property Int64_vb() As String
            Get
                Return CType(Me("Int64_vb"),String)
            End Get
            Set
                Me("Int64_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Guid")>  _
        Public Property Guid_vb() As String
            Get
                Return CType(Me("Guid_vb"),String)
            End Get
            Set
                Me("Guid_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TimeSpan")>  _
        Public Property Time_vb() As String
            Get
                Return CType(Me("Time_vb"),String)
            End Get
            Set
                Me("Time_vb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property MustUpgrade() As Boolean
            Get
                Return CType(Me("MustUpgrade"),Boolean)
            End Get
            Set
                Me("MustUpgrade") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TemplateFolder() As String
            Get
                Return CType(Me("TemplateFolder"),String)
            End Get
            Set
                Me("TemplateFolder") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.PribeNix.My.MySettings
            Get
                Return Global.PribeNix.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
