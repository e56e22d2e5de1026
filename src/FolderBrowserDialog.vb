' Wraps a FolderBrowserDialog1 instance behind the CommonDialog base class. Showing, resetting,
' path access and disposal are all forwarded to the one wrapped dialog created in the constructor.
Imports System.Windows.Forms

Public Class FolderBrowserDialog

    Inherits CommonDialog

    Private m_dialog As FolderBrowserDialog1

    Public Sub New()

        m_dialog = New FolderBrowserDialog1()

    End Sub 'New

    Public Overloads Function ShowDialog() As DialogResult

        Return m_dialog.ShowDialog()

    End Function 'ShowDialog

    ''' <summary>
    ''' Ignores hwndOwner; CommonDialog.ShowDialog reaches this and gets True only for an OK result.
    ''' </summary>
    Protected Overrides Function RunDialog(ByVal hwndOwner As IntPtr) As Boolean

        Return m_dialog.ShowDialog() = DialogResult.OK

    End Function 'RunDialog

    Public Overrides Sub Reset()

        m_dialog.Reset()

    End Sub 'Reset

    Public Property Path() As String
        Get
            Return m_dialog.selectedPath
        End Get
        Set(ByVal Value As String)
            m_dialog.selectedPath = Value
        End Set
    End Property

    Public Shadows Sub Dispose()

        m_dialog.Dispose()

    End Sub 'Dispose

End Class
