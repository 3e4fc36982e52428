' Defines the three edition display names as constants, reachable without creating an instance.
Option Explicit On

Namespace CommChk

    Public Structure AppEdition

        Public Const LightEdition As String = "Light Edition"
        Public Const StandardEdition As String = "Standard Edition"
        Public Const ProfessionalEdition As String = "Professional Edition"

        ''' <summary>
        ''' Visual Basic requires a structure to declare at least one instance field; constants do
        ''' not count.
        ''' </summary>
        Private dummy As String

    End Structure

End Namespace
