''' <summary>
''' Value categories a record-set column can report through its DataType property.
''' </summary>
Public Enum FitsDataType
    [Text]
    Numeric
    [DateTime]
    Unknown
End Enum
