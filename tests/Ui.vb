Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ui
    ''' <summary>
    ''' Pumps the windows' messages until Done holds, for 15 s at most.
    ''' </summary>
    Function Until(ByVal Done As Func(Of Boolean)) As Boolean
        Dim Deadline As Date = Date.Now.AddSeconds(15)
        While Not Done() And Date.Now < Deadline
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return Done()
    End Function
End Module
