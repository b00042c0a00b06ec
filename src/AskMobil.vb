' A partial Windows Forms class whose Dispose override releases the designer's component container
' before handing off to the base form, and which holds form-level state. That state includes
' arrays, paired current and previous selected indices for fan type, ResaMax and speed, layout
' gaps, a set of index fields, and a Win32 import.
Imports System.Security.Cryptography
Imports System.Drawing
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports SpreadsheetLight

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AskMobil
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Only an explicit Dispose call releases managed components; when Disposing is False, as
		' from a finalizer, they are skipped.
		If Disposing Then
			' The container can be Nothing when the designer created no components, so the check
			' avoids a null reference.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs on both paths, so the form's own resources are released whether or
		' not Disposing is True.
		MyBase.Dispose(Disposing)
	End Sub
#End Region
    Dim x_CHK_COMBO_INPUT As Integer
    Dim GROUP() As Integer
    Dim CODE() As Short
    Dim VERSIONS() As String
    Dim DISABLE_Request_from() As Short
    Dim DISABLE_Request_from2() As Short
    Dim DISABLE_Request_from3() As Short
    Dim DISABLE_Request_from4() As Short
    ''' <summary>
    ''' Each Actual/Prec pair keeps a current and a prior selected index side by side.
    ''' </summary>
    Dim Actual_FanType_SelectedIndex As Short
    Dim Prec_FanType_SelectedIndex As Short
    Dim Actual_ResaMax_SelectedIndex As Short
    Dim Prec_ResaMax_SelectedIndex As Short
    Dim Actual_Speed_SelectedIndex As Short
    Dim Prec_Speed_SelectedIndex As Short
    Dim CHECKED_COMBO_LISTLostFocus As Boolean
    Dim V_gap As Single 'vertical distance from a text & relative combolist
    Dim H_gap As Single
    Dim NumOfMobilInput As Short
    Dim idxPosizsList As Short
    Dim idxPosizNam As Short
    Dim idxNumUnit As Short
    Dim idxEsecuz As Short
    Dim idxFanType As Short
    Dim idxMotorType As Short
    Dim idxNumOfCoils As Short
    Dim idxQualiFun As Short
    Dim idxResaMax As Short
    Dim idxSpeed As Short
    Dim idxResaMaxModel As Short
    Dim idxCoilOption As Short
    Dim idxPowerDat0 As Short
    Dim idxStartThirdFrame As Short
    Dim idxPowerDat As Short
    Dim idxWaterDat As Short
    Dim idxMaxNoiseLevel As Short
    Dim idxGlycolDat As Short
    Dim idxExtPress As Short
    Dim idxAirDat As Short
    Dim idxDatAzzer As Short
    Dim LastInput As Short
    Dim lblPosizNam As String
    Dim lblNumUnit As String
    Dim WaterDat1 As String
    Dim WaterDat2 As String
    Dim WaterDat3 As String
    Dim LastModified As Short
    Dim NumOfVERSIONS As Short
    Dim Previous_ESECUZ_Descr As String
    ''' <summary>
    ''' The Win32 function returns the handle of the window that is currently in the foreground;
    ''' without an Alias it binds by this exact name.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" () As Integer
End Class
