Imports System.IO
Imports Xunit

''' <summary>
''' Settings, through each part's own Common.
''' </summary>
Public Class SettingsTests
  Inherits KeepsSettings

  Private Shared Function Invoke(ByVal common As Type, ByVal name As String, ByVal ParamArray args As Object()) As Object
    Return common.GetMethod(name).Invoke(Nothing, args)
  End Function

  ''' <summary>
  ''' Every IniSetX stores its trimmed value where IniGetX reads it; Registory.ini keeps a section
  ''' per key.
  ''' </summary>
  <Theory, InlineData(GetType(ExcelAddIn.Common)), InlineData(GetType(OutlookDialer.Common))>
  Sub EverySetterIsReadBackByItsGetter(ByVal common As Type)
    Dim setters = common.GetMethods().Where(Function(m) m.Name.StartsWith("IniSet")).ToArray()
    Assert.Equal(15, setters.Length)
    For Each setter In setters
      Dim getter As String = "IniGet" & setter.Name.Substring(6)
      If setter.GetParameters().Length = 2 Then
        setter.Invoke(Nothing, {"first", " 71 "})
        setter.Invoke(Nothing, {"second", "72"})
        Assert.Equal(getter & " 71 72", getter & " " & CStr(Invoke(common, getter, "first")) & " " & CStr(Invoke(common, getter, "second")))
      Else
        setter.Invoke(Nothing, {" 71 "})
        Assert.Equal(getter & " 71", getter & " " & CStr(Invoke(common, getter)))
      End If
    Next
  End Sub

  ''' <summary>
  ''' Missing keys give the getters' defaults; sections and keys match case-blind and values are
  ''' trimmed; a number setting without digits reads 0.
  ''' </summary>
  <Theory, InlineData(GetType(ExcelAddIn.Common)), InlineData(GetType(OutlookDialer.Common))>
  Sub MissingKeysGiveDefaultsAndFileValuesAreTrimmed(ByVal common As Type)
    Assert.Equal("AMI", Invoke(common, "IniGetMethod"))
    Assert.Equal(0, Invoke(common, "IniGetDialog"))
    Assert.Equal(1, Invoke(common, "IniGetPosition"))
    Assert.Equal(5038, Invoke(common, "IniGetSipPort"))
    Assert.Equal("default", Invoke(common, "IniGetContext"))
    Assert.Equal("", Invoke(common, "IniGetKey", "absent"))

    File.WriteAllText(DataPath & "Dialer.ini", "[PC]" & vbCrLf & " Dialog = abc " & vbCrLf & "position=x1" & vbCrLf &
                      "[plan]" & vbCrLf & "prefix =   0120  " & vbCrLf)
    Assert.Equal(0, Invoke(common, "IniGetDialog"))
    Assert.Equal(0, Invoke(common, "IniGetPosition"))
    Assert.Equal("0120", Invoke(common, "IniGetPrefix"))
  End Sub
End Class
