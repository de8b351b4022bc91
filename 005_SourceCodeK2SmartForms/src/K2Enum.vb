''' <summary>
''' Groups the enumerations shared by the smart-form controls as nested types. K2GridFormula uses
''' K2Operation to choose a column aggregate and K2FormatOption to choose how it displays.
''' K2GotoButton uses K2ButtonAfterClickAction for what happens after a successful save, and passes
''' K2SaveType.GotoButton to the page. The byte-backed enums number their members from zero. The
''' exception is K2ButtonType, whose PlanButton is explicitly 4.
''' </summary>
Public Class K2Enum

    Public Enum K2AuthenticationType
        IntegratedAuthentication
        ConfigAuthentication
        ExternalManagerAuthentication
    End Enum

    Public Enum K2ButtonType As Byte
        FinishButton
        UpdateButton
        PlanButton = 4
    End Enum

    Public Enum K2ButtonAfterClickAction
        DisablePage
        DoNothing
        Redirect
        CloseBrowser
    End Enum

    Public Enum K2ProcessFlowType As Byte
        Synchronous
        Asynchronous
    End Enum

    Public Enum K2FormatOption As Byte
        None
        GeneralNumber
        Currency
        Fixed
        Standard
        Percent
        Scientific
        WholeNumber
    End Enum

    Public Enum K2Operation As Byte
        Sum
        Average
        Maximum
        Minimum
        Count
    End Enum

    Public Enum K2SaveType As Byte
        FinishButton
        UpdateButton
        GotoButton
        RedirectButton
        PlanButton
    End Enum

    Public Enum K2GetDataType As Byte
        All
        Add
        Edit
        Delete
        Update
    End Enum

    Public Enum K2PageType
        ClientPage
        PlanPage
    End Enum

End Class
