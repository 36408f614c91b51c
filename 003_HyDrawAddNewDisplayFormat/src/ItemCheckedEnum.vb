''' <summary>
''' The kind of library item whose display formats are listed (004's library commands pass it in);
''' None until one is chosen.
''' </summary>
Public Enum ItemCheckedEnum
    Component = 0
    ExternalPorts = 1
    SubSystems = 2
    None = 3
End Enum
