' Maps one message template record to a database table through XPO, holding its name, subject
' line, contact type, body text and default flag. Each property setter routes through
' SetPropertyValue, so the session tracks changes before saving. The shared Fields object and its
' nested FieldsClass build OperandProperty values for writing query criteria against these
' properties, optionally under a nested property path.
Option Strict On
Imports DevExpress.Xpo
Imports System.ComponentModel
Imports DevExpress.Data.Filtering

Namespace GarnoTor
Public Class Templates
    Inherits DevExpress.Xpo.XPLiteObject

    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub

#Region "properties"
    Dim _templateID As Integer
    ''' <summary>
    ''' Key(True) marks this as the primary key and lets XPO generate its value when the record is
    ''' first saved.
    ''' </summary>
    <Key(True)>
    Public Property TemplateID() As Integer
        Get
            Return _templateID
        End Get
        Set(value As Integer)
            ' SetPropertyValue updates the backing field through XPO, which lets the session
            ' notice the change and raise change notifications.
            SetPropertyValue(NameOf(TemplateID), _templateID, value)
        End Set
    End Property


    Dim _templateName As String
    ''' <summary>
    ''' Size limits the mapped column to 100 characters.
    ''' </summary>
    <Size(100)>
    Public Property TemplateName() As String
        Get
            Return _templateName
        End Get
        Set(value As String)
            SetPropertyValue(Of String)(NameOf(TemplateName), _templateName, value)
        End Set
    End Property


    Dim _messageSubjectLine As String
    <Size(200)>
    Public Property MessageSubjectLine() As String
        Get
            Return _messageSubjectLine
        End Get
        Set(value As String)
            SetPropertyValue(Of String)(NameOf(MessageSubjectLine), _messageSubjectLine, value)
        End Set
    End Property


    Dim _contactTypeID As Integer
    Public Property ContactTypeID() As Integer
        Get
            Return _contactTypeID
        End Get
        Set(value As Integer)
            SetPropertyValue(NameOf(ContactTypeID), _contactTypeID, value)
        End Set
    End Property


    ''' <summary>
    ''' No Size attribute, so this column takes XPO's default string length.
    ''' </summary>
    Dim _templateText As String
    Public Property TemplateText() As String
        Get
            Return _templateText
        End Get
        Set(value As String)
            SetPropertyValue(Of String)(NameOf(TemplateText), _templateText, value)
        End Set
    End Property


    Dim _defaultTemplate As Boolean
    Public Property DefaultTemplate() As Boolean
        Get
            Return _defaultTemplate
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)(NameOf(DefaultTemplate), _defaultTemplate, value)
        End Set
    End Property

#End Region


#Region "Fields"
    ''' <summary>
    ''' Created on first access to Fields and then reused for every later call.
    ''' </summary>
    Shared _Fields As FieldsClass

    ''' <summary>
    ''' Shadows hides the base Fields so callers get operands for this class's properties.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Fields() As FieldsClass
        Get
            If Object.ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property

    Public Class FieldsClass
        Inherits DevExpress.Xpo.PersistentBase.FieldsClass

#Region "Constructors"
        Public Sub New()
            MyBase.new
        End Sub

        ''' <summary>
        ''' The path given here becomes the prefix GetNestedName adds, so a path "Template" yields
        ''' operands such as "Template.TemplateName".
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.new(propertyName)
        End Sub
#End Region

        Public ReadOnly Property TemplateID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(TemplateID)))
            End Get
        End Property


        Public ReadOnly Property TemplateName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(TemplateName)))
            End Get
        End Property


        Public ReadOnly Property MessageSubjectLine() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(MessageSubjectLine)))
            End Get
        End Property


        Public ReadOnly Property ContactTypeID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ContactTypeID)))
            End Get
        End Property


        Public ReadOnly Property TemplateText() As OperandProperty
            Get
                ' These two use string literals rather than NameOf, so they must be edited by hand
                ' if the properties are renamed.
                Return New OperandProperty(GetNestedName("TemplateText"))
            End Get
        End Property

        Public ReadOnly Property DefaultTemplate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DefaultTemplate"))
            End Get
        End Property

    End Class
#End Region
End Class
End Namespace
