''' <summary>
''' Pairs a System.Data.DbType with a .NET type, and builds two lookup dictionaries of such pairs:
''' one keyed by DbType and one keyed by .NET type. Each dictionary is built on the first call to
''' its Create method and cached in a field, so later calls return the same instance. Every entry is
''' made through the overridable CreateDataTypeMap, so a subclass can substitute its own map type.
''' The .NET-type dictionary also depends on the database kind and default date-time kind passed on
''' that first call.
''' </summary>
<System.CLSCompliant(True)> _
<System.Diagnostics.DebuggerDisplay("DataTypeMap: {m_DatabaseType} {m_DotNetType.FullName}")> _
Public Class DataTypeMap

#Region " private data "

    ''' <summary>
    ''' ReadOnly, so it is fixed at construction; the parameterless constructor leaves it at the
    ''' enum default, and nothing can set it afterwards.
    ''' </summary>
    Private ReadOnly m_DatabaseType As System.Data.DbType
    ''' <summary>
    ''' Unlike the database type this can change after construction, but the .NET-type dictionary
    ''' captured it as a key when the entry was added, so changing it later does not re-key that
    ''' dictionary.
    ''' </summary>
    Private m_DotNetType As System.Type
    ''' <summary>
    ''' Cache for CreateTypeMappingDictionaryByDbType; Nothing until that method is first called.
    ''' </summary>
    Private m_MappingDictionaryByDbType As System.Collections.Generic.Dictionary(Of System.Data.DbType, DataTypeMap)
    ''' <summary>
    ''' Cache for CreateTypeMappingDictionaryByDotNetType; filled on the first call and kept
    ''' whatever arguments later calls pass.
    ''' </summary>
    Private m_MappingDictionaryByDotNetType As System.Collections.Generic.Dictionary(Of System.Type, DataTypeMap)

#End Region

#Region " constructors "

    ''' <summary>
    ''' Leaves both types unset; DotNetType can be assigned later through its property, DatabaseType
    ''' cannot.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal databaseType As System.Data.DbType, ByVal dotNetType As System.Type)
        m_DatabaseType = databaseType
        m_DotNetType = dotNetType
    End Sub

#End Region

#Region " properties "

    Public ReadOnly Property DatabaseType() As System.Data.DbType
        Get
            Return m_DatabaseType
        End Get
    End Property

    Public Property DotNetType() As Type
        Get
            Return m_DotNetType
        End Get
        Set(ByVal value As Type)
            m_DotNetType = value
        End Set
    End Property

#End Region

#Region " create type mapping collections "

    ''' <summary>
    ''' Factory hook used for every entry of both dictionaries; an override can return a DataTypeMap
    ''' subclass carrying extra data.
    ''' </summary>
    Protected Overridable Function CreateDataTypeMap(ByVal databaseType As System.Data.DbType, ByVal dotNetType As Type) As DataTypeMap
        Return New DataTypeMap(databaseType, dotNetType)
    End Function

#Region " by database type "

    ''' <summary>
    ''' Mapping is constant regardless of database.
    ''' </summary>
    Public Overridable Function CreateTypeMappingDictionaryByDbType() As System.Collections.Generic.Dictionary(Of System.Data.DbType, DataTypeMap)

        ' lazy load dictionary
        If m_MappingDictionaryByDbType Is Nothing Then

            ' Assigned before the entries are added; each DbType below appears only once, so none
            ' of the Add calls meets a duplicate key.
            m_MappingDictionaryByDbType = New System.Collections.Generic.Dictionary(Of System.Data.DbType, DataTypeMap)

            ' Several DbTypes share a .NET type. AnsiString, AnsiStringFixedLength, String,
            ' StringFixedLength and Xml all give String. Date, DateTime and DateTime2 all give
            ' DateTime, and Currency and Decimal both give Decimal. This table therefore cannot be
            ' inverted into one keyed by .NET type without dropping entries.
            Dim m1 As DataTypeMap = CreateDataTypeMap(DbType.AnsiString, GetType(String))
            Dim m2 As DataTypeMap = CreateDataTypeMap(DbType.AnsiStringFixedLength, GetType(String))
            Dim m3 As DataTypeMap = CreateDataTypeMap(DbType.Binary, GetType(Byte()))
            Dim m4 As DataTypeMap = CreateDataTypeMap(DbType.Boolean, GetType(Boolean))
            Dim m5 As DataTypeMap = CreateDataTypeMap(DbType.Byte, GetType(Byte))
            Dim m6 As DataTypeMap = CreateDataTypeMap(DbType.Currency, GetType(Decimal))
            Dim m7 As DataTypeMap = CreateDataTypeMap(DbType.Date, GetType(DateTime))
            Dim m8 As DataTypeMap = CreateDataTypeMap(DbType.DateTime, GetType(DateTime))
            Dim m9 As DataTypeMap = CreateDataTypeMap(DbType.DateTime2, GetType(DateTime))
            Dim m10 As DataTypeMap = CreateDataTypeMap(DbType.DateTimeOffset, GetType(DateTimeOffset))
            Dim m11 As DataTypeMap = CreateDataTypeMap(DbType.Decimal, GetType(Decimal))
            Dim m12 As DataTypeMap = CreateDataTypeMap(DbType.Double, GetType(Double))
            Dim m13 As DataTypeMap = CreateDataTypeMap(DbType.Guid, GetType(Guid))
            Dim m14 As DataTypeMap = CreateDataTypeMap(DbType.Int16, GetType(Int16))
            Dim m15 As DataTypeMap = CreateDataTypeMap(DbType.Int32, GetType(Int32))
            Dim m16 As DataTypeMap = CreateDataTypeMap(DbType.Int64, GetType(Int64))
            Dim m17 As DataTypeMap = CreateDataTypeMap(DbType.Object, GetType(Object))
            Dim m18 As DataTypeMap = CreateDataTypeMap(DbType.SByte, GetType(SByte))
            Dim m19 As DataTypeMap = CreateDataTypeMap(DbType.Single, GetType(Single))
            Dim m20 As DataTypeMap = CreateDataTypeMap(DbType.String, GetType(String))
            Dim m21 As DataTypeMap = CreateDataTypeMap(DbType.StringFixedLength, GetType(String))
            Dim m22 As DataTypeMap = CreateDataTypeMap(DbType.Time, GetType(TimeSpan))
            Dim m23 As DataTypeMap = CreateDataTypeMap(DbType.UInt16, GetType(UInt16))
            Dim m24 As DataTypeMap = CreateDataTypeMap(DbType.UInt32, GetType(UInt32))
            Dim m25 As DataTypeMap = CreateDataTypeMap(DbType.UInt64, GetType(UInt64))
            Dim m26 As DataTypeMap = CreateDataTypeMap(DbType.VarNumeric, GetType(Int64))
            Dim m27 As DataTypeMap = CreateDataTypeMap(DbType.Xml, GetType(String))

            ' Keyed by each map's own DatabaseType, so a lookup key always equals the DbType
            ' stored in the entry it returns; 27 entries in all.
            m_MappingDictionaryByDbType.Add(m1.DatabaseType, m1)
            m_MappingDictionaryByDbType.Add(m2.DatabaseType, m2)
            m_MappingDictionaryByDbType.Add(m3.DatabaseType, m3)
            m_MappingDictionaryByDbType.Add(m4.DatabaseType, m4)
            m_MappingDictionaryByDbType.Add(m5.DatabaseType, m5)
            m_MappingDictionaryByDbType.Add(m6.DatabaseType, m6)
            m_MappingDictionaryByDbType.Add(m7.DatabaseType, m7)
            m_MappingDictionaryByDbType.Add(m8.DatabaseType, m8)
            m_MappingDictionaryByDbType.Add(m9.DatabaseType, m9)
            m_MappingDictionaryByDbType.Add(m10.DatabaseType, m10)
            m_MappingDictionaryByDbType.Add(m11.DatabaseType, m11)
            m_MappingDictionaryByDbType.Add(m12.DatabaseType, m12)
            m_MappingDictionaryByDbType.Add(m13.DatabaseType, m13)
            m_MappingDictionaryByDbType.Add(m14.DatabaseType, m14)
            m_MappingDictionaryByDbType.Add(m15.DatabaseType, m15)
            m_MappingDictionaryByDbType.Add(m16.DatabaseType, m16)
            m_MappingDictionaryByDbType.Add(m17.DatabaseType, m17)
            m_MappingDictionaryByDbType.Add(m18.DatabaseType, m18)
            m_MappingDictionaryByDbType.Add(m19.DatabaseType, m19)
            m_MappingDictionaryByDbType.Add(m20.DatabaseType, m20)
            m_MappingDictionaryByDbType.Add(m21.DatabaseType, m21)
            m_MappingDictionaryByDbType.Add(m22.DatabaseType, m22)
            m_MappingDictionaryByDbType.Add(m23.DatabaseType, m23)
            m_MappingDictionaryByDbType.Add(m24.DatabaseType, m24)
            m_MappingDictionaryByDbType.Add(m25.DatabaseType, m25)
            m_MappingDictionaryByDbType.Add(m26.DatabaseType, m26)
            m_MappingDictionaryByDbType.Add(m27.DatabaseType, m27)

        End If

        ' Returns the cached instance itself, so a caller that adds or removes entries changes
        ' what every later call sees.
        Return m_MappingDictionaryByDbType

    End Function

#End Region

#Region " by .net type "

    ''' <summary>
    ''' Passes DateTimeType.Unset. For MSSqlServer that maps DateTime to DbType.DateTime2; for other
    ''' databases the date-time kind is not consulted.
    ''' </summary>
    Public Overridable Function CreateTypeMappingDictionaryByDotNetType(databaseType As DatabaseType) As System.Collections.Generic.Dictionary(Of System.Type, DataTypeMap)
        Return CreateTypeMappingDictionaryByDotNetType(databaseType, DateTimeType.Unset)
    End Function

    ''' <summary>
    ''' Because the result is cached by the first call, databaseType and defaultDateTimeType on
    ''' later calls are ignored. For example, a first call with MSSqlServer and Unset maps DateTime
    ''' to DbType.DateTime2. A later call with another database still gets that DateTime2 entry.
    ''' </summary>
    Public Overridable Function CreateTypeMappingDictionaryByDotNetType(databaseType As DatabaseType, defaultDateTimeType As DateTimeType) As System.Collections.Generic.Dictionary(Of System.Type, DataTypeMap)

        ' lazy load dictionary
        If m_MappingDictionaryByDotNetType Is Nothing Then

            m_MappingDictionaryByDotNetType = New System.Collections.Generic.Dictionary(Of System.Type, DataTypeMap)

            ' Keyed by System.Enum itself; Dictionary compares Type keys exactly, so a lookup with
            ' a specific enum type does not find this entry.
            Dim m1 As DataTypeMap = CreateDataTypeMap(DbType.Decimal, GetType(System.Enum))
            Dim m2 As DataTypeMap = CreateDataTypeMap(DbType.String, GetType(String))
            Dim m3 As DataTypeMap = CreateDataTypeMap(DbType.Binary, GetType(Byte()))
            Dim m4 As DataTypeMap = CreateDataTypeMap(DbType.Byte, GetType(Byte))
            Dim m5 As DataTypeMap = CreateDataTypeMap(DbType.Boolean, GetType(Boolean))
            Dim m6 As DataTypeMap = CreateDataTypeMap(DbType.Decimal, GetType(Decimal))

            ' Set in at most one branch below, and the DateTime entry is added inside that branch
            ' rather than with the other entries.
            Dim m7 As DataTypeMap

            ' For MSSqlServer the default date-time kind chooses between DbType.DateTime and
            ' DbType.DateTime2; a value matching none of the three tests adds no DateTime entry.
            If databaseType = DatabaseType.MSSqlServer Then

                If defaultDateTimeType = DateTimeType.DateTime Then
                    m7 = CreateDataTypeMap(DbType.DateTime, GetType(DateTime))
                    m_MappingDictionaryByDotNetType.Add(m7.DotNetType, m7)
                End If

                ' These are separate Ifs, but defaultDateTimeType equals at most one of the tested
                ' values, so at most one DateTime entry is added and Add never sees a duplicate.
                If defaultDateTimeType = DateTimeType.DateTime2 Then
                    m7 = CreateDataTypeMap(DbType.DateTime2, GetType(DateTime))
                    m_MappingDictionaryByDotNetType.Add(m7.DotNetType, m7)
                End If

                If defaultDateTimeType = DateTimeType.Unset Then
                    m7 = CreateDataTypeMap(DbType.DateTime2, GetType(DateTime))
                    m_MappingDictionaryByDotNetType.Add(m7.DotNetType, m7)
                End If

            Else
                ' Every database other than MSSqlServer gets DbType.DateTime, whatever
                ' defaultDateTimeType is.
                m7 = CreateDataTypeMap(DbType.DateTime, GetType(DateTime))
                m_MappingDictionaryByDotNetType.Add(m7.DotNetType, m7)
            End If

            Dim m8 As DataTypeMap = CreateDataTypeMap(DbType.DateTimeOffset, GetType(DateTimeOffset))
            Dim m9 As DataTypeMap = CreateDataTypeMap(DbType.Double, GetType(Double))
            Dim m10 As DataTypeMap = CreateDataTypeMap(DbType.Int32, GetType(Int32))
            Dim m11 As DataTypeMap = CreateDataTypeMap(DbType.Int64, GetType(Int64))
            Dim m12 As DataTypeMap = CreateDataTypeMap(DbType.Guid, GetType(Guid))
            Dim m13 As DataTypeMap = CreateDataTypeMap(DbType.Time, GetType(TimeSpan))
            Dim m14 As DataTypeMap = CreateDataTypeMap(DbType.Int16, GetType(Int16))

            ' m7 is left out of this run because its branch above already added it; adding it
            ' again would throw on the duplicate DateTime key.
            m_MappingDictionaryByDotNetType.Add(m1.DotNetType, m1)
            m_MappingDictionaryByDotNetType.Add(m2.DotNetType, m2)
            m_MappingDictionaryByDotNetType.Add(m3.DotNetType, m3)
            m_MappingDictionaryByDotNetType.Add(m4.DotNetType, m4)
            m_MappingDictionaryByDotNetType.Add(m5.DotNetType, m5)
            m_MappingDictionaryByDotNetType.Add(m6.DotNetType, m6)
            ' The remaining entries give thirteen besides DateTime. UInt16, UInt32, UInt64, SByte,
            ' Single and Object have DbType mappings but no entry here, so lookups for those .NET
            ' types miss.
            m_MappingDictionaryByDotNetType.Add(m8.DotNetType, m8)
            m_MappingDictionaryByDotNetType.Add(m9.DotNetType, m9)
            m_MappingDictionaryByDotNetType.Add(m10.DotNetType, m10)
            m_MappingDictionaryByDotNetType.Add(m11.DotNetType, m11)
            m_MappingDictionaryByDotNetType.Add(m12.DotNetType, m12)
            m_MappingDictionaryByDotNetType.Add(m13.DotNetType, m13)
            m_MappingDictionaryByDotNetType.Add(m14.DotNetType, m14)

        End If

        ' Returns the cached instance, which every caller of either overload shares.
        Return m_MappingDictionaryByDotNetType

    End Function

#End Region

#End Region

End Class
