' Stand-in for the enumerations of the GrapeCity InputMan controls (GrapeCity.Win.Input).
' Where the callers spell one value several ways (designers of different versions), each
' spelling is a name of the same value; numbers that designers cast (CType(2, ...)) keep their meaning.
Namespace GrapeCity.Win.Input

    Public Enum ControlEffect
        [Default] = 0
        ZeroOpacity = 1
        Flat = 2
        Standard = 2
        Custom = 2
        Item2 = 2
        NoFrame = 2
        Kind3003 = 2
        [Single] = 2
    End Enum

    Public Enum AlignHorizontal
        Left = 0
        Center = 1
        Right = 2
        Far = 2
    End Enum

    Public Enum AlignVertical
        Top = 0
        Center = 1
        Middle = 1
        Far = 2
    End Enum

    ''' <summary>How focus left the control; 3 and 4 are the forward and backward moves of the Enter shortcuts.</summary>
    Public Enum ExitKeys
        Tab = 1
        ShiftTab = 2
        Forward = 3
        Backward = 4
        Escape = 5
    End Enum

    ''' <summary>Actions a shortcut key runs; 1 moves to the next control and 2 to the previous one.</summary>
    Public Enum KeyActions
        NextControl = 1
        [Next] = 1
        NextCell = 1
        FocusToNextControl = 1
        MoveToNextControl = 1
        TabNext = 1
        PreviousControl = 2
        Previous = 2
        FocusToPreviousControl = 2
        FocusPreviousControl = 2
        MoveToPreviousControl = 2
        TabPrev = 2
        DropDown = 3
        CloseDropDown = 4
        Increase = 5
        Decrease = 6
        Submit = 7
        EndEdit = 8
        Newline = 9
    End Enum

    Public Enum Visibility
        [False] = 0
        Never = 0
        NotShown = 0
        Auto = 1
        Automatic = 1
        [Default] = 1
    End Enum

    Public Enum ButtonPosition
        [Default] = 0
        Right = 0
        Left = 1
        Inside = 2
        None = 3
    End Enum

    Public Enum IconType
        None = 0
        Information = 1
        Warning = 2
        WarningInfo = 2
        [Error] = 4
        IconError = 4
    End Enum

    Public Enum HighlightText
        [False] = 0
        [True] = 1
        SelectedItem = 2
    End Enum

    Public Enum ClearAction
        EmptyString = 0
        AllCondition = 1
    End Enum

    Public Enum EditMode
        Insert = 0
        Overwrite = 1
    End Enum

    Public Enum AllowSpace
        [False] = 0
        Narrow = 1
        Wide = 2
        Both = 3
    End Enum

    Public Enum EllipsisMode
        None = 0
        EllipsisEnd = 1
    End Enum

    Public Enum ImeSentenceMode
        Normal = 0
        Conversion = 1
    End Enum

    Public Enum ScrollBarMode
        [Auto] = 0
        Fixed = 1
        Both = 2
    End Enum

End Namespace
