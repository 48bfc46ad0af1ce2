' Stand-in for the product's dialer (AMIDialer.exe) and the phone it drives: records the number it
' was asked to dial, on its output and in AMIDialer.log beside itself.
Imports System.IO

Module AMIDialer
  Sub Main(ByVal args As String())
    Dim number As String = String.Join(" ", args)
    Console.WriteLine("AMIDialer: dialing " & number)
    File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AMIDialer.log"), number & vbLf)
  End Sub
End Module
