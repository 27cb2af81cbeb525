''' <summary>
''' Snapshots mapped property values at EditBegin and records the current values at EditEnd.
''' EditCancel writes the snapshot back.
''' </summary>
Public Class EditHelper

#Region " constructor "

    ''' <summary>
    ''' EditHelper is a class that monitors changes to your underlying object.
    '''
    '''   Your object only records changes if it is derived from the ChangeTrackingBase class.
    '''
    '''   Your object supports change tracking at the property level for properties
    '''     of type string and numeric.
    '''
    '''   EditHeler provides methods to support the edit pattern:
    '''     Call EditBegin before making any changes.
    '''     Call EditEnd after making changes.
    '''     Call EditCancel if you want change the values back to before EditBegin values.
    '''
    '''   EditHelper object supports Begin() and End() nesting.
    '''   Begin() and End() must be correctly paired.
    '''
    ''' </summary>
    ''' <param name="factory">The database type factory, required to tell instances of EditHelper what type of data objects they are then editing.</param>
    ''' <param name="value">The object being then edited.</param>
    ''' <param name="factory">An IDatabaseTypesFactory object, for your database type.</param>
    ''' <param name="value">The object to edit</param>
    Public Sub New(ByVal factory As IDatabaseTypesFactory, ByVal value As Object)
        m_Value = value
        m_factory = factory
    End Sub

#End Region

#Region " data "

    Private m_Value As Object
    Private m_Changes As New System.Collections.Generic.Dictionary(Of String, ChangedProperty)
    Private m_factory As IDatabaseTypesFactory
    Private m_EditLevel As Integer

#End Region

#Region " begin, end and cancel edit "

    ''' <summary>
    ''' EditBegin tells the EditHelper object that you are going to edit
    '''   the property values on the object you passed in on the constructor.
    ''' EditBegin will record the original property values of the underlying object. 
    ''' </summary>
    ''' <remarks>EditBegin called with multiple nesting (and in an internal 'finally' clause) can result in multiple instances of EditEnd within the code.</remarks>
    Public Sub EditBegin()

        ' A nested EditBegin keeps the snapshot of the outermost one.
        m_EditLevel += 1
        If m_EditLevel > 1 Then
            Exit Sub
        End If

        ' get the properties from the underlying object
        Dim mapper As IObjectDatabaseMapper = m_factory.CreateObjectDatabaseMapper
        ' Columns are fetched again on each call, so all edit methods must see the same mapped
        ' property names.
        Dim cs As System.Collections.Generic.IList(Of DatabaseColumn) = mapper.ObtainColumns(m_Value)

        For i As Integer = 0 To cs.Count - 1

            Dim c As DatabaseColumn = cs(i)

            ' The PropertyInfo is filled in here because EditCancel sets values through it.
            If c.PropertyInfo Is Nothing Then
                c.PropertyInfo = ObjectReflector.ObtainPropertyInfo(m_Value, c.MappedPropertyName)
            End If

            ' get the property value from the underlying object
            ' (ChangeTrackingBase base class records the original property value in addition to the current property value)

            Dim v As New ChangedProperty
            v.PropertyName = c.MappedPropertyName
            v.OldValue = ObjectReflector.ObtainChangeTrackingPropertyValue(m_Value, c.MappedPropertyName)
            ' An edit begun after EditEnd replaces the earlier snapshot.
            m_Changes(c.MappedPropertyName) = v

        Next

    End Sub

    ''' <summary>
    ''' EditEnd tells the EditHelper object that you have completed updating the 
    '''   property values on the object you passed in on the constructor.
    ''' EditEnd will record the new property values of the underlying object. 
    ''' EditBegin called with multiple nesting (and in an internal 'finally' clause) can result in multiple instances of EditEnd within the code.</summary>
    ''' <remarks>EditEnd should be called in a finally clause.</remarks>
    Public Sub EditEnd()

        m_EditLevel -= 1
        ' get the properties from the underlying object
        Dim mapper As IObjectDatabaseMapper = m_factory.CreateObjectDatabaseMapper()
        Dim cs As System.Collections.Generic.IList(Of DatabaseColumn) = mapper.ObtainColumns(m_Value)

        ' EditBegin must have run first, because the indexer throws KeyNotFoundException for a
        ' property that has no snapshot.
        For i As Integer = 0 To cs.Count - 1

            Dim c As DatabaseColumn = cs(i)

            If c.PropertyInfo Is Nothing Then
                c.PropertyInfo = ObjectReflector.ObtainPropertyInfo(m_Value, c.MappedPropertyName)
            End If

            ' get the property value from the underlying object
            ' (ChangeTrackingBase base class records the orginal value in addiiton to the current property value)

            m_Changes(c.MappedPropertyName).NewValue = ObjectReflector.ObtainChangeTrackingPropertyValue(m_Value, c.MappedPropertyName)

        Next

    End Sub

    ''' <summary>
    ''' EditCancel tells the EditHelper object that you wish to set back the 
    '''   property values to those noted when EditBegin was called. 
    ''' EditBegin called with multiple nesting (and in an internal 'finally' clause) can result in multiple instances of EditEnd within the code.
    ''' </summary>
    Public Sub EditCancel()

        Dim mapper As IObjectDatabaseMapper = m_factory.CreateObjectDatabaseMapper
        Dim cs As System.Collections.Generic.IList(Of DatabaseColumn) = mapper.ObtainColumns(m_Value)

        ' Restores only OldValue. NewValue and the recorded changes are left unchanged.
        For i As Integer = 0 To cs.Count - 1

            Dim c As DatabaseColumn = cs(i)

            If c.PropertyInfo Is Nothing Then
                c.PropertyInfo = ObjectReflector.ObtainPropertyInfo(m_Value, c.MappedPropertyName)
            End If

            ' get the property value from the underlying object
            Dim v As ChangedProperty = m_Changes(c.MappedPropertyName)
            ' (ChangeTrackingBase base class records the orginal value in addiiton to the current property value)

            c.PropertyInfo.SetValue(m_Value, v.OldValue, Nothing)

        Next

    End Sub

#End Region

#Region " obtain changes "

    Public Function ObtainChange(ByVal propertyName As String) As ChangedProperty
        ' Throws KeyNotFoundException for an unknown name, or when called before EditBegin.
        Return m_Changes(propertyName)
    End Function

    Public Function ObtainChanges() As System.Collections.Generic.IList(Of ChangedProperty)

        ' The order follows ObtainColumns. NewValue stays Nothing until EditEnd has run.
        Dim ret As System.Collections.Generic.IList(Of ChangedProperty) = New System.Collections.Generic.List(Of ChangedProperty)

        ' get the properties from the underlying object

        Dim mapper As IObjectDatabaseMapper = m_factory.CreateObjectDatabaseMapper
        Dim cs As System.Collections.Generic.IList(Of DatabaseColumn) = mapper.ObtainColumns(m_Value)

        For i As Integer = 0 To cs.Count - 1
            Dim c As DatabaseColumn = cs(i)
            Dim v As ChangedProperty = m_Changes(c.MappedPropertyName)
            ret.Add(v)
        Next

        Return ret

    End Function

#End Region

End Class
