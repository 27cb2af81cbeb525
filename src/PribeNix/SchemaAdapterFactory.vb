' Turns each found adapter into an instance and keeps, in the order found, those that implement
' ISchemaFactory. A Nothing collection, which FindProviders returns when it finds none, gives an
' empty list.
Imports PribeNix.Symbiotic

Public Class SchemaAdapterFactory
    Public Shared Function ObtainSchemaFactories(items As Collections.ObjectModel.Collection(Of IAdapterItem)) As IList(Of ISchemaFactory)
        Dim schemas As IList(Of ISchemaFactory) = New List(Of ISchemaFactory)

        If items IsNot Nothing Then
            For i As Integer = 0 To items.Count - 1
                Dim adp As ISchemaFactory = TryCast(SchemaAdapterServices.CreateInstance(items.Item(i)), ISchemaFactory)

                If adp IsNot Nothing Then
                    schemas.Add(adp)
                End If
            Next i
        End If

        Return schemas
    End Function
End Class
