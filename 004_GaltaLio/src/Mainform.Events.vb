Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RaiseEvent with no subscriber does nothing in VB. Handlers run synchronously on the thread
    ''' that raises the event, so a handler that updates controls must marshal to the UI thread when
    ''' the event is raised from another thread.
    ''' </summary>
    Public Event Sock_Error As Sock_ErrorEventHandler
    ''' <summary>
    ''' Because these fields are WithEvents, any Handles clause bound to them follows the new object
    ''' whenever the field is reassigned, and stops firing when it is set to Nothing.
    ''' </summary>
    Private WithEvents CMenu As ContextMenuStrip
End Class
