' Holds twenty-seven Inventor ButtonDefinition references, numbered 43 through 69, as event-bound
' fields of the add-in server class, so that methods declared with Handles on these fields respond
' to their button events.
Imports Inventor

Namespace obtevan
Partial Public Class obtevan
    Implements Inventor.ApplicationAddInServer

    ''' <summary>
    ''' WithEvents makes Visual Basic attach handlers when an object is assigned to the field and
    ''' detach them when it is replaced or set to Nothing, so a field left at its default Nothing
    ''' raises no events.
    ''' </summary>
    Private WithEvents oButtonDefinition43 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition44 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition45 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition46 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition47 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition48 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition49 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition50 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition51 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition52 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition53 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition54 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition55 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition56 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition57 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition58 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition59 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition60 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition61 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition62 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition63 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition64 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition65 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition66 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition67 As Inventor.ButtonDefinition
    Private WithEvents oButtonDefinition68 As Inventor.ButtonDefinition
    ''' <summary>
    ''' This is the last field in the range; like the others it is private, so only members of this
    ''' partial class can assign it or handle its events.
    ''' </summary>
    Private WithEvents oButtonDefinition69 As Inventor.ButtonDefinition
End Class
End Namespace
