' Stores an ID, a name, an optional comment and texts grouped by section name, each keyed by an
' integer within its section. The constructor creates the empty outer dictionary, so
' addSectionText can be called at once; it creates a section's inner dictionary the first time
' that section name appears.
Imports System.ComponentModel
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms

Public Class ClassApplicationTexts

    Friend ReadOnly Property ID As Integer
    Friend ReadOnly Property Name As String
    Friend ReadOnly Property Comment As String
        Get
            Return _Comment
        End Get
    End Property
    Friend ReadOnly Property Sections() As Dictionary(Of String, Dictionary(Of Integer, String))
        Get
            Return _SectionList
        End Get
    End Property

    Private _Comment As String
    Dim _SectionList As Dictionary(Of String, Dictionary(Of Integer, String))

    Public Sub New(iID As Integer, sName As String)
        _ID = iID
        _Name = sName
        _SectionList = New Dictionary(Of String, Dictionary(Of Integer, String))
    End Sub

    Friend Sub setComment(sComment As String)
        Try
            _Comment = sComment
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub addSectionText(sSection As String, iValue As Integer, sText As String)
        Try
            If Not _SectionList.ContainsKey(sSection) Then
                Dim dictionary As New Dictionary(Of Integer, String)
                _SectionList.Add(sSection, dictionary)
            End If
            ' A value already present in the section makes Add throw, and the empty Catch discards
            ' it, so the first text stored for that value is kept.
            _SectionList(sSection).Add(iValue, sText)
        Catch ex As Exception
        End Try
    End Sub

End Class
