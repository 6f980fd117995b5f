Option Strict Off
Option Explicit On
''' <summary>
''' Carries an error's details back to the calling routine and raises them through Err.
''' </summary>
Public Class clsGSError

  ' /**
  '   <summary> Dieses Object dient u.a.:
  '       -   zur Rückgabe einer Fehlermeldung über Parameter FROM Sub/Function TO aufrufende Routine
  '           Das wird mit der Funktion errMsg.Raise realisiert.
  '       -   Zur Behandlung von Error-Objekten
  '   </summary>
  ' */

  Private mlngNumber As Long
  Private mstrDescription As String
  Private mlngHelpContext As Long
  Private mstrHelpFile As String
  ''' <summary>
  ''' Raise never sets this field; it changes only through its property and is reset by Clear.
  ''' </summary>
  Private mlngLastDllError As Long
  Private mstrSource As String

  ' /**
  '   <summary> Raises the error
  '     Direct Input via "errMsg.Raise lngErrNr, "Moduname/Routine", "Error-Description"
  '   </summary>
  '   <param name="lngNumber" type="long"> Fehlernummer der aufgerufenen Funktion
  '   </param>
  '   <param name="strSource" type="string"> Name des Moduls (in .vb, nicht File-Name)
  '       Name +"/"+ Funktion o. Sub
  '   </param>
  '   <param name="strDescription" type="string"> Description von Err raise
  '       Ist die erläuternde Fehlermeldung
  '   </param>
  '   <param name="strHelpFile" optional="True" type="string"> Hilfedatei
  '   </param>
  '   <param name="lngHelpContext" optional="True" type="long"> Hilfekontext
  '   </param>
  ' */
  Public Sub Raise(ByVal lngNumber As Long, Optional ByVal strSource As String = "", Optional ByVal strDescription As String = "", Optional ByVal strHelpFile As String = "", Optional ByVal lngHelpContext As Long = 0)
    ' The fields are stored before raising, so they stay readable on this object after Err.Raise
    ' leaves the method.
    mlngNumber = lngNumber
    mstrDescription = strDescription
    mlngHelpContext = lngHelpContext
    mstrHelpFile = strHelpFile
    mstrSource = strSource

    ' CInt throws an OverflowException for numbers outside the Integer range instead of raising
    ' the given error.
    Err.Raise(CInt(mlngNumber), mstrSource, mstrDescription, mstrHelpFile, mlngHelpContext)
  End Sub

  ''' <summary>
  ''' Resets only this object's fields; the global Err object is left as it is.
  ''' </summary>
  Public Sub Clear()
    mstrSource = ""
    mlngLastDllError = 0
    mstrHelpFile = ""
    mlngHelpContext = 0
    mstrDescription = ""
    mlngNumber = 0
  End Sub

  ' ----- Properties LET/GET Initialize/Setup
  Public Property Source() As String
    Get
      Source = mstrSource
    End Get
    Set(ByVal Value As String)
      mstrSource = Value
    End Set
  End Property

  ' ----- Properties LET/GET Initialize/Setup
  Public Property LastDllError() As Long
    Get
      LastDllError = mlngLastDllError
    End Get
    Set(ByVal Value As Long)
      mlngLastDllError = Value
    End Set
  End Property

  ' ----- Properties LET/GET Initialize/Setup
  Public Property HelpFile() As String
    Get
      HelpFile = mstrHelpFile
    End Get
    Set(ByVal Value As String)
      mstrHelpFile = Value
    End Set
  End Property

  ' ----- Properties LET/GET Initialize/Setup
  Public Property HelpContext() As Long
    Get
      HelpContext = mlngHelpContext
    End Get
    Set(ByVal Value As Long)
      mlngHelpContext = Value
    End Set
  End Property

  ' ----- Properties LET/GET Initialize/Setup
  Public Property Description() As String
    Get
      Description = mstrDescription
    End Get
    Set(ByVal Value As String)
      mstrDescription = Value
    End Set
  End Property

  ' ----- Properties LET/GET Initialize/Setup
  Public Property Number() As Long
    Get
      Number = mlngNumber
    End Get
    Set(ByVal Value As Long)
      mlngNumber = Value
    End Set
  End Property

End Class
