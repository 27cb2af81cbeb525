''' <summary>
''' Parameterless ITracer implementation; its Trace method receives a numeric level, a label and a
''' data string.
''' </summary>
Public Class DefaultTracer
    Implements ITracer

#Region " constructor "

    Public Sub New()

    End Sub

#End Region

#Region " write trace file "

    Public Sub Trace(ByVal level As Integer, ByVal label As String, ByVal data As String) Implements ITracer.Trace


    End Sub

#End Region

End Class
