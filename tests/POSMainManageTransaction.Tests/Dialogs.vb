''' <summary>
''' Answers the dialogs that a call opens, as its user would: a timer of the test's message loop finds each named form in
''' turn once it shows and posts the answer to it, so a dialog that an answer opens is answered as well.
''' </summary>
Public Module Dialogs

    Public Function Answer(ByVal formName As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(formName, action)
    End Function

    ''' <summary>An answer that presses the named button of the dialog.</summary>
    Public Function Press(ByVal formName As String, ByVal buttonName As String) As KeyValuePair(Of String, Action(Of Form))
        Return Answer(formName, Sub(f) Control(Of Button)(f, buttonName).PerformClick())
    End Function

    ''' <summary>An answer that adds the text of the message box (frmPOSMessage) to shown and presses its OK.</summary>
    Public Function ReadMessage(ByVal shown As List(Of String)) As KeyValuePair(Of String, Action(Of Form))
        Return Answer("frmPOSMessage", Sub(f)
                                           shown.Add(Control(Of Label)(f, "lblMessage").Text)
                                           Control(Of Button)(f, "btnOK").PerformClick()
                                       End Sub)
    End Function

    ''' <summary>Runs the call while the answers are given in turn, each to its dialog; every answer must be used.</summary>
    Public Function Answering(Of TResult)(ByVal callWithDialogs As Func(Of TResult), ByVal ParamArray answers() As KeyValuePair(Of String, Action(Of Form))) As TResult
        Dim nextAnswer As Integer = 0
        Dim answered As Form = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       If nextAnswer >= answers.Length Then
                                           timer.Stop()
                                           Return
                                       End If
                                       Dim shown As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(
                                           Function(f) f.Name = answers(nextAnswer).Key AndAlso f.Visible AndAlso f IsNot answered)
                                       If shown Is Nothing Then Return
                                       Dim action As Action(Of Form) = answers(nextAnswer).Value
                                       nextAnswer += 1
                                       answered = shown
                                       shown.BeginInvoke(New MethodInvoker(Sub() action(shown)))
                                   End Sub
            timer.Start()
            Dim result As TResult = callWithDialogs()
            Assert.Equal(answers.Length, nextAnswer)
            Return result
        End Using
    End Function

    Public Sub Answering(ByVal callWithDialogs As Action, ByVal ParamArray answers() As KeyValuePair(Of String, Action(Of Form)))
        Answering(Function()
                      callWithDialogs()
                      Return True
                  End Function, answers)
    End Sub

    ''' <summary>Runs the call; True when it showed the named dialog, which is then closed.</summary>
    Public Function Shows(ByVal formName As String, ByVal callWithDialog As Action) As Boolean
        Dim shown As Boolean = False
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.Name = formName AndAlso o.Visible)
                                       If f Is Nothing Then Return
                                       shown = True
                                       f.Close()
                                   End Sub
            timer.Start()
            callWithDialog()
        End Using
        Return shown
    End Function

    ''' <summary>Presses the button cell of a row the way a mouse click does (down and up over the cell).</summary>
    Public Sub ClickCell(ByVal table As XPTable.Models.Table, ByVal row As Integer, ByVal column As Integer)
        Dim x As Integer = table.ColumnModel.Columns.Cast(Of XPTable.Models.Column)().Take(column).Sum(Function(c) c.Width) + table.ColumnModel.Columns(column).Width \ 2
        Dim y As Integer = table.ColumnModel.HeaderHeight + row * table.TableModel.RowHeight + table.TableModel.RowHeight \ 2
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        For Each handler As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(table, {e})
        Next
    End Sub

    Public Function Control(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

End Module
