Namespace ProxyLibrary

    ''' <summary>
    ''' Resource ids of the side-rail anti-sag rule's property sheet: its title (the prompt the
    ''' constructor sets), the first page bitmap and the captions of its four pages, the same ids the
    ''' other side-rail rules use.
    ''' </summary>
    Public Enum PromptKey
        ULTRASLTITLE = 83803
        ULTRASLBITMAP = 21044
        SYSTEMPAGETITLE = 83815
        VERTICALRAILSPAGETITLE = 83961
        EAVESHANGERPAGETITLE = 83947
        DIAGONALBRACEPAGETITLE = 83936
    End Enum

End Namespace
