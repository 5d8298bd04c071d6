''' <summary>
''' RPikpolleg's jobs, each through the form as the program shows it. The top panel of pages 1
''' and 2 is 6 units tall at Y0PLOT 8.5, so with P_SCF 38 and P_H 684 a value 5/8 up its axis
''' (X_P 0.25 m of ±1, θ_0 45° of ±180) lies on row 218 and X_P -0.25 m on row 275; with OPTIME 1
''' column 150 is no grid line.
''' </summary>
Public Class PikTests

    Private Const Part As String = "001_RPikpolleg"

    ''' <summary>Writes PIKPOLLEG.DAT and .TRJ with a constant X_P and θ_0 and one fixed pose.</summary>
    Private Shared Sub WritePik(top As String, xp As Double, the0 As Double)
        Dim records As New List(Of Double())
        records.Add({-0.1, -0.1, 0.1, -0.1})
        records.Add({0.35, 0.4, 0.15, 0.4, 0.35, 0.2})
        records.Add({-0.1, 0.1, -0.7, -0.6, -10, 10, 1})
        For i = 0 To 200
            records.Add({i / 200, xp, 0, 0, -0.7, 0, 0, 0, 0, 0, the0, 0, 0, 80, 0, 0, -60, 0, 0})
        Next
        WriteRecords(Path.Combine(top, "PIKPOLLEG.DAT"), """TEST"",""TEST""", records)
        records.Clear()
        For i = 0 To 200
            records.Add({i / 200, -0.1, -0.1, -0.3, -0.4, -0.05, -0.7, 0.05, -0.7, 0.3, -0.4, 0.1, -0.1, 0, -0.7})
        Next
        WriteRecords(Path.Combine(top, "PIKPOLLEG.TRJ"), Nothing, records)
    End Sub

    Private Shared Function TopPanelRows(f As RPikpolleg.RPikpolleg) As List(Of Integer)
        Return RowsOf(f.PictureBox1.Image, 150, Color.Blue, 133, 361)
    End Function

    ''' <summary>Shows the form as the program starts it and clicks Run.</summary>
    Private Shared Function Started() As RPikpolleg.RPikpolleg
        Dim f As New RPikpolleg.RPikpolleg()
        f.Show()
        f.Run.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub StartsWithItsFiveButtons()
        OnUi(Sub()
                 Using f As New RPikpolleg.RPikpolleg()
                     CheckStart(f, "RPik2r")
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub RunPlotsTheFootMotionOfTheFiles()
        OnUi(Sub()
                 WritePik(NewDataDir(), 0.25, 0)
                 Using f = Started()
                     Assert.Equal(1, Module1.P_page)
                     Assert.True(Module1.graphIsCreated)
                     Assert.Equal({217, 218}, TopPanelRows(f))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub NextPGoesThroughPagesTwoToFourAndStaysOnFour()
        OnUi(Sub()
                 WritePik(NewDataDir(), 0, 45)
                 Using f = Started()
                     f.NextP.PerformClick()
                     Assert.Equal(2, Module1.P_page)
                     Assert.Equal({217, 218}, TopPanelRows(f))
                     For Each expected In {3, 4, 4}
                         Dim before = f.PictureBox1.Image
                         f.NextP.PerformClick()
                         Assert.Equal(expected, Module1.P_page)
                         Assert.True(Module1.graphIsCreated)
                         Assert.NotSame(before, f.PictureBox1.Image)
                     Next
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub PrevPGoesBackAndOnPageOneReadsTheFilesAgain()
        OnUi(Sub()
                 Dim top = NewDataDir()
                 WritePik(top, 0.25, 0)
                 Using f = Started()
                     f.NextP.PerformClick()
                     f.PrevP.PerformClick()
                     Assert.Equal(1, Module1.P_page)
                     Assert.Equal({217, 218}, TopPanelRows(f))
                     WritePik(top, -0.25, 0)
                     f.PrevP.PerformClick()
                     Assert.Equal(1, Module1.P_page)
                     Assert.Equal({274, 275}, TopPanelRows(f))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub SaveGWritesTheShownPageAsBmpAndCancelWritesNothing()
        OnUi(Sub()
                 Dim top = NewDataDir()
                 CopyShipped(Part, "PIKPOLLEG.DAT", top)
                 CopyShipped(Part, "PIKPOLLEG.TRJ", top)
                 Using f = Started()
                     CheckSaveG(f, f.SaveG, f.SaveFileDialog1, f.PictureBox1, top, 133, 361)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub PrintGSendsThePageToThePrinterAndCancelPrintsNothing()
        OnUi(Sub()
                 Dim top = NewDataDir()
                 CopyShipped(Part, "PIKPOLLEG.DAT", top)
                 CopyShipped(Part, "PIKPOLLEG.TRJ", top)
                 Using f = Started()
                     CheckPrintG(f, f.PrintG)
                 End Using
             End Sub)
    End Sub

    ''' <summary>
    ''' While the animation of page 4 runs, its DoEvents lets clicks through; Run, NextP, PrevP
    ''' and SaveG must let the drawing finish undisturbed.
    ''' </summary>
    <Fact>
    Public Sub ButtonsClickedDuringTheAnimationDoNothing()
        OnUi(Sub()
                 WritePik(NewDataDir(), 0.25, 0)
                 Using f = Started()
                     f.NextP.PerformClick()
                     f.NextP.PerformClick()
                     ClickDuring(f, f.NextP, f.Run, f.NextP, f.PrevP, f.SaveG)
                     Assert.Equal(4, Module1.P_page)
                     Assert.True(Module1.graphIsCreated)
                 End Using
             End Sub)
    End Sub

End Class
