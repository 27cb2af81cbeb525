' Publishes SQL trace events through one shared EventSource instance, Log, writing each label and
' SQL text under event id 1.
Imports System.Diagnostics.Tracing

Public NotInheritable Class TraceSqlEventSource
    Inherits EventSource

#Region " constructor "

    Public Sub New()
        MyBase.New
    End Sub

#End Region

#Region " data "

    Private Shared m_id As Integer = 1

    Public Shared Log As New TraceSqlEventSource()

#End Region

#Region " write trace event "

    Public Sub Trace(label As String, sql As String)

        Me.WriteEvent(m_id, label, sql)

    End Sub

#End Region

End Class
