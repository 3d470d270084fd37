' Part of a disposable class that adds one panel field whose events can be handled.
Partial Public Class Lichtsenden
    Implements IDisposable

    ''' <summary>
    ''' Because of WithEvents, Handles clauses follow whichever panel this field holds.
    ''' </summary>
    Private WithEvents pn_kopf As Panel

End Class
