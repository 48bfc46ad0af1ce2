Imports System.IO
Imports System.Windows.Forms

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests observe: the numbers the dialer stand-in was started with, and the message boxes.
''' </summary>
Friend Module Support
  Private ReadOnly LogPath As String = AppDomain.CurrentDomain.BaseDirectory & "AMIDialer.log"

  ''' <summary>
  ''' Runs action and returns the numbers it had the dialer dial, waiting for expected numbers, or
  ''' two seconds when none is expected.
  ''' </summary>
  Function Dialed(ByVal action As Action, Optional ByVal expected As Integer = 1) As String()
    File.Delete(LogPath)
    action()
    Dim deadline As Date = Now.AddSeconds(If(expected = 0, 2, 20))
    Do While Now < deadline AndAlso (expected = 0 OrElse Logged().Length < expected)
      Threading.Thread.Sleep(100)
    Loop
    Return Logged()
  End Function

  Private Function Logged() As String()
    Return If(File.Exists(LogPath), File.ReadAllLines(LogPath), New String() {})
  End Function

  ''' <summary>
  ''' Runs action, answering each message box it shows with answer; returns how many it showed.
  ''' </summary>
  Function Answering(ByVal answer As DialogResult, ByVal action As Action) As Integer
    Dim shown As New HashSet(Of Form)
    Using timer As New Timer With {.Interval = 100}
      AddHandler timer.Tick, Sub()
                               For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                 shown.Add(box)
                                 box.DialogResult = answer
                               Next
                             End Sub
      timer.Start()
      action()
    End Using
    Return shown.Count
  End Function
End Module

''' <summary>
''' Each test starts with no settings in the data folder or beside the add-ins, and leaves them as it
''' found them.
''' </summary>
Public Class KeepsSettings
  Implements IDisposable

  Private Shared ReadOnly Lanvozo As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Lanvozo"
  Protected Shared ReadOnly DataPath As String = Lanvozo & "/Dialer/"
  Protected Shared ReadOnly ExeIni As String = AppDomain.CurrentDomain.BaseDirectory & "Dialer.ini"
  Private ReadOnly files As String() = {DataPath & "Dialer.ini", DataPath & "Registory.ini", ExeIni}
  Private ReadOnly hadFolder As Boolean = Directory.Exists(Lanvozo)
  Private ReadOnly saved As Byte()() = files.Select(Function(f) If(File.Exists(f), File.ReadAllBytes(f), Nothing)).ToArray()

  Public Sub New()
    Directory.CreateDirectory(DataPath)
    For Each f As String In files
      File.Delete(f)
    Next
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    For i As Integer = 0 To files.Length - 1
      If saved(i) IsNot Nothing Then
        File.WriteAllBytes(files(i), saved(i))
      ElseIf File.Exists(files(i)) Then
        File.Delete(files(i))
      End If
    Next
    If Not hadFolder Then Directory.Delete(Lanvozo, True)
  End Sub
End Class
