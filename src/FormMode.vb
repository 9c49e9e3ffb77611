''' <summary>
''' Named form states, implicitly numbered from 0 (AddNew) to 5 (Init).
''' </summary>
Public Enum FormMode
    AddNew
    Update
    Delete
    Browse
    Print
    Init
End Enum
