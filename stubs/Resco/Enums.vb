' Stand-in for the enumerations of Resco.Controls (AdvancedList and DetailView) that myTimeEasy sets.
' Only the members the program names, plus the default each property starts with.

''' <summary>How the list selects rows. The stand-in keeps one selected row in every mode.</summary>
Public Enum SelectionMode
    None = 0
    FullRow = 1
    MultiSimple = 2
    MultiRows = 3
    MultiProgress = 4
End Enum

''' <summary>Where a text cell puts its text inside its bounds.</summary>
Public Enum Alignment
    TopLeft = 0
    MiddleLeft = 1
    BottomLeft = 2
    BottomRight = 3
End Enum

''' <summary>Frame drawn around an image cell.</summary>
Public Enum BorderType
    None = 0
    Solid = 1
End Enum

''' <summary>Frame of a DetailView item's editor.</summary>
Public Enum ItemBorder
    Normal = 0
    None = 1
End Enum

''' <summary>DropDown lets the user type free text; DropDownList only picks entries.</summary>
Public Enum RescoComboBoxStyle
    DropDown = 0
    DropDownList = 1
End Enum

''' <summary>DateTime edits date and time; Time shows and edits only the time (the date is kept).</summary>
Public Enum RescoDateTimePickerStyle
    DateTime = 0
    Time = 1
End Enum
