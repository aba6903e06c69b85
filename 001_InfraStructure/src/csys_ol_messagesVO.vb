Option Strict Off
Option Explicit On

''' <summary>
''' COM clients create this class through its ProgId, so keep that string unchanged if the class or
''' namespace is renamed.
''' </summary>
<System.Runtime.InteropServices.ProgId("csys_ol_messagesVO_NET.csys_ol_messagesVO")> Public Class csys_ol_messagesVO
	''' <summary>
	''' Until set, the string fields hold Nothing and the integer fields hold 0.
	''' </summary>
	Private mmsg_caption As String
	Private mmsg_const As String
	Private mmsg_id As Integer
	Private mmsg_Language As Integer
	Private mmsg_severe As Integer
	Private mmsg_style As Integer
	Private mmsg_text As String
	''' <summary>
	''' Setters store values unchecked, so callers must enforce any range for language, severity or
	''' style.
	''' </summary>
	Public Property msg_caption() As String
		Get
			' Assigning to the property name sets the value that Get returns.
			msg_caption = mmsg_caption
		End Get
		Set(ByVal Value As String)
			mmsg_caption = Value
		End Set
	End Property
	'<summary>
	'Eindeutiger Buchstabencode für die Meldung
	'</summary>
	Public Property msg_const() As String
		Get
			msg_const = mmsg_const
		End Get
		Set(ByVal Value As String)
			mmsg_const = Value
		End Set
	End Property
	'<summary>
	'Zahlenschlüssel der Meldung
	'</summary>
	Public Property msg_id() As Integer
		Get
			msg_id = mmsg_id
		End Get
		Set(ByVal Value As Integer)
			mmsg_id = Value
		End Set
	End Property
	'<summary>
	'Sprache der Meldung
	'</summary>
	Public Property msg_Language() As Integer
		Get
			msg_Language = mmsg_Language
		End Get
		Set(ByVal Value As Integer)
			mmsg_Language = Value
		End Set
	End Property
	'<summary>
	'Schweregrad der Meldung (FATAL/WARNING/..)
	'</summary>
	Public Property msg_severe() As Integer
		Get
			msg_severe = mmsg_severe
		End Get
		Set(ByVal Value As Integer)
			mmsg_severe = Value
		End Set
	End Property
	'<summary>
	'Code für das anzuzeigende Symbol
	'</summary>
	Public Property msg_style() As Integer
		Get
			msg_style = mmsg_style
		End Get
		Set(ByVal Value As Integer)
			mmsg_style = Value
		End Set
	End Property
	'<summary>
	'Text der Meldung
	'</summary>
	Public Property msg_text() As String
		Get
			msg_text = mmsg_text
		End Get
		Set(ByVal Value As String)
			mmsg_text = Value
		End Set
	End Property
End Class
