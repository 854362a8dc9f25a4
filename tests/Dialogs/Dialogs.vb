Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs that a program opens while a test drives it on the test's thread:
''' each message box gets Answer and its text is kept in Texts; a save dialog is given SaveAs and
''' confirmed, or cancelled when SaveAs is Nothing.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Public SaveAs As String
    Private WithEvents Watch As New Timer With {.Interval = 20}

    Public Sub New()
        Watch.Start()
    End Sub

    Private Sub Watch_Tick(sender As Object, e As EventArgs) Handles Watch.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.DialogResult <> DialogResult.None Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(Field(f, "msgbox_text")))
                f.DialogResult = Answer
            ElseIf f.GetType().Name = "DialogForm" Then
                Dim owner As Object = Field(f, "owner")
                If SaveAs Is Nothing Then
                    f.DialogResult = DialogResult.Cancel
                Else
                    CType(Field(owner, "fileNameComboBox"), ComboBox).Text = SaveAs
                    CType(Field(owner, "openSaveButton"), Button).PerformClick()
                End If
            End If
        Next
    End Sub

    Private Shared Function Field(target As Object, name As String) As Object
        Dim t As Type = target.GetType()
        Do
            Dim fi As FieldInfo = t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
            If fi IsNot Nothing Then Return fi.GetValue(target)
            t = t.BaseType
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Watch.Dispose()
    End Sub
End Class
