''' <summary>
''' Small enumerations shared across the layer; SeverityLevel and Load_Type set explicit integer
''' values, so their numbers do not depend on member order.
''' </summary>
Public Enum SeverityLevel
    None = 0
    Minor = 1
    Moderate = 2
    Major = 3
End Enum

Public Enum QuestionManagerCreationFlags
    EmptyManager
End Enum

Public Enum QuestionType
    CheckboxMarkOne
    CheckboxMarkAll
    Combobox
    Textbox
End Enum

Public Enum OrderStatesBy
    StateNameAscending
    StateNameDescending
    StateProvinceAscending
    StateProvinceDescending
End Enum

Public Enum Load_Type
    LoadAll = 0
    LoadNone = 1
    Quick = 2
    LoadSavedSearchEvents = 3
End Enum
