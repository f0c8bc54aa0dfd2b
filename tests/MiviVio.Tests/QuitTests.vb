Imports System.Reflection

''' <summary>
''' Runs last, since collections are ordered by name, and checks that the opacity bar sets the
''' camera window's opacity and that Quit stores the camera place and opacity for the next start.
''' One program is started in a domain: the bar is moved and the camera window is shifted, then the
''' program quits through its menu. The registry values are then checked, and a new start in a fresh
''' domain must restore them. The body methods are Shared because ProgramFixture.Run calls them
''' inside the program's domain.
''' </summary>
<Collection("3 Quit")>
Public Class QuitTests
    Private ReadOnly program As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub

    <Fact>
    Public Sub OpacityBarSetsTheCameraOpacityAndQuitKeepsThePlaceForTheNextStart()
        program.Run(AddressOf MoveBody)
        program.Quit()
        SavedBody()
        program.Start()
        program.Run(AddressOf RestoredBody)
    End Sub

    Private Shared Function Camera() As Form
        Return RunningProgram.UI(Function() RunningProgram.Main.OwnedForms.OfType(Of frmCamera).Single())
    End Function

    Private Shared Sub MoveBody()
        Dim f As frmMain = RunningProgram.Main
        RunningProgram.UI(Sub()
                              ' A user's scroll: the value moves, then the bar raises Scroll.
                              f.HScrollBar1.Value = 80
                              ' OnScroll is protected, so reflection is the only way to raise
                              ' Scroll; setting Value alone does not raise it.
                              Dim onScroll As MethodInfo = GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance)
                              onScroll.Invoke(f.HScrollBar1, New Object() {New ScrollEventArgs(ScrollEventType.ThumbPosition, 80)})
                              Camera().Location = New Point(40, 60)
                          End Sub)
        ' A bar value of 80 is expected to give an opacity of 0.8, compared to two decimal places.
        Assert.Equal(0.8, RunningProgram.UI(Function() Camera().Opacity), 2)
    End Sub

    Private Shared Sub SavedBody()
        ' Val turns the stored value into a Double whether it was saved as text or as a number.
        Assert.Equal(40, CInt(Val(RunningProgram.Setting("CameraPosX"))))
        Assert.Equal(60, CInt(Val(RunningProgram.Setting("CameraPosY"))))
        Assert.Equal(0.8, Val(RunningProgram.Setting("Opacity")), 2)
    End Sub

    Private Shared Sub RestoredBody()
        Assert.Equal(New Point(40, 60), RunningProgram.UI(Function() Camera().Location))
        Assert.Equal(80, RunningProgram.UI(Function() RunningProgram.Main.HScrollBar1.Value))
        Assert.Equal(0.8, RunningProgram.UI(Function() Camera().Opacity), 2)
    End Sub
End Class
