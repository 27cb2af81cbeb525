''' <summary>
''' How a relation property is joined to its parent.
''' </summary>
Public Enum RelationshipType
    OneToOne
    OneToMany
    IdentityOneToMany
    SingleObject
    RelationTable
End Enum
