Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Drives the programs' screens under Mono (needs a display, e.g. Xvfb on DISPLAY=:99). A click
''' that opens modal dialogs is run by WithDialogs: a timer, ticking inside each dialog's modal loop,
''' hands every newly shown modal form to the next handler, which answers it as a user would.
''' </summary>
Public Module UiHelpers

    ''' <summary>
    ''' Runs action; each modal form it shows goes, in order, to the next handler. Returns the
    ''' text of each dialog handled (a MessageBox's message, else the form's caption) and fails
    ''' when a handler is left over.
    ''' </summary>
    Public Function WithDialogs(ByVal action As Action, ParamArray handlers As Action(Of Form)()) As List(Of String)
        Dim pending As New Queue(Of Action(Of Form))(handlers)
        Dim texts As New List(Of String)
        ' Dialogs already open belong to an outer WithDialogs.
        Dim handled As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible))
        Dim failure As Exception = Nothing
        Dim onTick As EventHandler = Nothing
        onTick =
            Sub(sender, e)
                handled.RemoveWhere(Function(f) Not f.Visible)
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f) Then
                        handled.Add(f)
                        texts.Add(DialogText(f))
                        ' A timer does not tick again while its handler runs, so a dialog that the
                        ' handler opens is answered by a timer of its own (the next handler in line).
                        Dim inner As New Timer With {.Interval = 50}
                        AddHandler inner.Tick, onTick
                        inner.Start()
                        ' A dialog nobody expected is cancelled, so the test fails instead of hanging.
                        ' A handler that fails cancels its dialog; its failure is thrown when action returns.
                        Try
                            If pending.Count = 0 Then f.DialogResult = DialogResult.Cancel Else pending.Dequeue()(f)
                        Catch ex As Exception
                            If failure Is Nothing Then failure = ex
                            f.DialogResult = DialogResult.Cancel
                        Finally
                            inner.Dispose()
                        End Try
                        Return
                    End If
                Next
            End Sub
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, onTick
        tmr.Start()
        Try
            action()
        Finally
            tmr.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("A dialog's handler failed: " & failure.Message, failure)
        Assert.True(texts.Count = handlers.Length, handlers.Length & " dialog(s) expected; shown: " & String.Join(" | ", texts))
        Return texts
    End Function

    ''' <summary>A MessageBox's message (Mono keeps it in the field msgbox_text), else the caption.</summary>
    Public Function DialogText(ByVal f As Form) As String
        Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fld IsNot Nothing Then Return CStr(fld.GetValue(f))
        Return f.Text
    End Function

    ''' <summary>Answers a dialog with the given button's result.</summary>
    Public Function Answer(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    ''' <summary>Answers a file dialog: types the path into its file name box and presses Open/Save.</summary>
    Public Function ChooseFile(ByVal path As String) As Action(Of Form)
        Return Sub(f)
                   Dim all As List(Of Control) = AllControls(f)
                   all.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save").PerformClick()
               End Sub
    End Function

    ''' <summary>The control and all controls inside it.</summary>
    Public Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

End Module
