Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the windows as a user would: pumps their messages and answers the dialogs they open.
''' </summary>
Module Ui
    ''' <summary>
    ''' Pumps messages until Done holds, for 15 s at most.
    ''' </summary>
    Function Until(ByVal Done As Func(Of Boolean)) As Boolean
        Dim Deadline As Date = Date.Now.AddSeconds(15)
        While Not Done() And Date.Now < Deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return Done()
    End Function

    ''' <summary>
    ''' Runs Body; each dialog of the program that opens meanwhile goes to Answer, and each message
    ''' box is closed. Returns how many message boxes were closed.
    ''' </summary>
    Function Answering(ByVal Answer As Action(Of Form), ByVal Body As Action) As Integer
        Dim Seen As New List(Of Form)
        Dim Boxes As Integer = 0
        Dim Ticker As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler Ticker.Tick,
            Sub()
                For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray
                    If Dialog.Modal And Not Seen.Contains(Dialog) Then
                        Seen.Add(Dialog)
                        If Dialog.GetType.Assembly Is GetType(Form).Assembly Then
                            Boxes += 1
                            Dialog.Close()
                        Else
                            Answer(Dialog)
                        End If
                    End If
                Next
            End Sub
        Ticker.Start()
        Try
            Body()
        Finally
            Ticker.Stop()
        End Try
        Return Boxes
    End Function
End Module
