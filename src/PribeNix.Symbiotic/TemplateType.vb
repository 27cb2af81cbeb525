''' <summary>
''' The kind of a code template, parsed by name from the template header.
''' </summary>
Public Enum TemplateType
    Interface1
    [Class]
    Column
    RelationChildOneToMany
    RelationParentOneToOne
    RelationParentIdentityOneToMany
    RelationProperty
    RelationPropertyAdd
    RelationPropertyRemove
End Enum
