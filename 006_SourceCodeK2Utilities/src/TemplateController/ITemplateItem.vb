Namespace TemplateController

    ' A page of a wizard run by the Controller: it asks each page whether to skip it and whether
    ' what the user entered is valid before moving on.
    Public Interface ITemplateItem
        Property SkipMe() As Boolean
        Function IsValid(ByRef ErrorMessage As String) As Boolean
    End Interface

End Namespace
