' Describes one menu entry with its text, target and nested Children. It gets a random ID when
' constructed, and GetLink reads the link from an optional branch.
Imports LMHypKernelWrp10
Imports Newtonsoft.Json
Imports System.Security.Cryptography

Namespace Model
Public Class MenuElement
    Private m_id As String
    Public Name As String
    Public Title As String
    Public RelatifLink As String = ""
    Public Cible As String
    Public Delay As Double = 0
    Public DHTML As String

    Public Children As New List(Of MenuElement)

    Public Property ID As String
        Get
            Return Me.m_id
        End Get
        Set(value As String)
            ' Nothing equals String.Empty in VB, so Nothing, empty and "null" leave the generated
            ' ID in place.
            If value <> String.Empty AndAlso value <> "null" Then _
                Me.m_id = value
        End Set
    End Property

    ' If you save this property with JSON it will cause trouble (surely, SaveAttributeTo need a CLMBranch instead of a branch name, it will break compatibility between v3 and v4)
    <JsonIgnore()>
    Public Branch As CLMBranch

    Public Sub New()
        m_id = GenerateId()
        Branch = New CLMBranch()
    End Sub

    ''' <summary>
    ''' Branch stays Nothing here, so GetLink returns "".
    ''' </summary>
    Public Sub New(name As String)
        Me.Name = name
        Me.m_id = GenerateId()
    End Sub

    Public Sub New(name As String, branch As CLMBranch)
        Me.Name = name
        Me.m_id = GenerateId()
        Me.Branch = branch
    End Sub

    Private Function GenerateId() As String
        Dim id As String = ""
        Using crypto As New RNGCryptoServiceProvider()
            ' Six bytes, since the bound is 5, give IDs like
            ' "@ObjectName@_MenuItem0A_1B_2C_3D_4E_5F".
            Dim randomNumber(5) As Byte

            crypto.GetBytes(randomNumber)

            id = "@ObjectName@_MenuItem" & BitConverter.ToString(randomNumber).Replace("-", "_")
        End Using

        Return id
    End Function

    Public Function GetLink() As String
        If Not IsNothing(Branch) Then
            Return Branch.RelatifLinkTo
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
