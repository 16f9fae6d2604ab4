' Base window that sends the Escape key to a shared start form and maps F1 to a help handler that
' derived forms can override; it also carries an engine reference for subclasses.
Imports System.Windows.Forms
Imports WelraTix

Public Class FormBase
    Inherits System.Windows.Forms.Form

    Public ourStartForm As Form_Start
    Private m_Engine As DccEngine

    Public Overridable Property ourEngine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal value As DccEngine)
            m_Engine = value
        End Set
    End Property


    ''' <summary>
    ''' Escape goes to the start form first; the base handler runs only if the start form did not
    ''' mark the event handled.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If ourStartForm IsNot Nothing And e.KeyCode = Keys.Escape Then
            ourStartForm.OnKeyDown_Wykonaj(e)
        End If
        If Not e.Handled Then MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        If ourStartForm IsNot Nothing And e.KeyCode = Keys.Escape Then
            ourStartForm.OnKeyUp_Wykonaj(e)
        End If
        If Not e.Handled Then MyBase.OnKeyUp(e)
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim Result As Boolean
        If keyData = Keys.F1 Then
            Button_Pomoc_Click(Nothing, Nothing)
            Result = True
        ElseIf ourStartForm IsNot Nothing AndAlso keyData = Keys.Escape Then
            If ourStartForm.ProcessDialogKey_Wykonaj(keyData) Then
                Result = True
            Else
                Result = MyBase.ProcessDialogKey(keyData)
            End If
        Else
            Result = MyBase.ProcessDialogKey(keyData)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' The F1 shortcut calls this with null arguments; it does nothing here, so derived forms
    ''' override it to show their help.
    ''' </summary>
    Public Overridable Sub Button_Pomoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class
