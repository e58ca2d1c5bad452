''' <summary>
''' Class to define a setting with its name and value
''' </summary>
Public Class SettingObject
	''' <summary>
	''' Setting's name
	''' </summary>
	Public Name As String
	''' <summary>
	''' Setting's value
	''' </summary>
	Public Value As String

	''' <param name="sName">Setting's name</param>
	''' <param name="sValue">Setting's value</param>
	Public Sub New(ByVal sName As String, Optional ByVal sValue As Object = 0)
		Name = sName
		Value = Convert.ToString(sValue)
	End Sub

End Class
