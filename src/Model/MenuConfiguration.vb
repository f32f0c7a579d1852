' Holds every setting of a menu as public fields: layout, animation, size, one set of style fields
' for primary items and one for secondary items, and the tree of elements. The string indexer and
' ExistItem reach these fields by name through reflection, and they convert mismatched values
' through a JSON round trip so that loosely typed loaded data can be written back.
' IsIdenticalToStyle uses the same lookup to test a MenuStyle's entries against the current
' values. IsEquals compares two configurations field by field, and Equals and GetHashCode build on
' it. FixMissingValues fills in the hover fonts, which have no default, from the normal fonts.
Imports System.Drawing
Imports LMHypKernelWrp10
Imports LMUtilRes10
Imports Newtonsoft.Json

Namespace Model
Public Class MenuConfiguration
    Public Type As String = "horizontal"
    Public AutoDocking As Boolean = False 'mis pour ne pas être modifiable par l'utilisateur

    Public AnimationType As String = "fade"
    Public KeepSameSizeInAllInstances As Boolean = False
    Public HasLoadedAPropertyBag As Boolean = False
    Public Width As Integer = 715
    Public Height As Integer = 40

    'Primary style
    Public PrimaryTextFont As CLogFont = New CLogFont("Arial", -16, 400) With {.col = Color.White}
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until the indexer or FixMissingValues sets it.
    ''' </summary>
    Public PrimaryHoverTextFont As CLogFont
    Public PrimaryTextPosition As TextPosition = TextPosition.POS_MIDDLE_CENTER
    Public PrimaryBorderType As String = "all" '"none", "left", "right", "top", "bottom", "all"
    ''' <summary>
    ''' Numeric settings like this one are kept as strings, so IsEquals compares them as text: "5"
    ''' and "05" count as different.
    ''' </summary>
    Public PrimaryRoundedCorners As String = "5" 'angle entre 0 et 100
    ''' <summary>
    ''' Color settings hold names such as GlobalColor2 rather than Color values.
    ''' </summary>
    Public PrimaryColor As String = "GlobalColor2"
    Public PrimaryGradientType As String = "vertical"
    Public PrimaryGradientColor As String = "GlobalColor1"
    Public PrimaryHoverColor As String = "GlobalColor2"
    Public PrimaryHoverGradientType As String = "vertical"
    Public PrimaryHoverGradientColor As String = "GlobalColor1"
    Public PrimarySpacing As String = "3"
    Public PrimaryBorderThickness As String = "1"
    Public PrimaryBorderColor As String = "GlobalRollover"
    Public PrimaryBorderRadiusStyle As String = "all" '"all", "top", "bottom"
    Public PrimaryShowCaret As Boolean = False

    'Secondary style
    Public SecondaryTextFont As CLogFont = New CLogFont("Arial", -16, 400) With {.col = Color.White}
    Public SecondaryHoverTextFont As CLogFont
    Public SecondaryTextPosition As TextPosition = TextPosition.POS_MIDDLE_CENTER
    Public SecondaryBorderType As String = "all" '"none", "left", "right", "top", "bottom", "all"
    Public SecondaryRoundedCorners As String = "5" 'angle entre 0 et 100
    Public SecondaryColor As String = "GlobalColor2"
    Public SecondaryGradientType As String = "vertical"
    Public SecondaryGradientColor As String = "GlobalColor1"
    Public SecondaryHoverColor As String = "GlobalColor2"
    Public SecondaryHoverGradientType As String = "vertical"
    Public SecondaryHoverGradientColor As String = "GlobalColor1"
    Public SecondarySpacing As String = "3"
    Public SecondaryBorderThickness As String = "1"
    Public SecondaryBorderColor As String = "GlobalRollover"
    Public SecondaryBorderRadiusStyle As String = "all" '"all", "top", "bottom"
    Public SecondaryShowCaret As Boolean = False

    ''' <summary>
    ''' IsIdenticalToStyle never looks at this list, and IsEquals compares it only when
    ''' compareElements is True.
    ''' </summary>
    Public Elements As List(Of MenuElement) = New List(Of MenuElement)

    Public Sub FixMissingValues()
        If IsNothing(PrimaryHoverTextFont) Then
            ' A JSON round trip makes the hover font a separate object, so setting its color below
            ' leaves PrimaryTextFont unchanged.
            PrimaryHoverTextFont = JsonConvert.DeserializeObject(Of CLogFont)(JsonConvert.SerializeObject(PrimaryTextFont))
            ' The hover color is white whatever the normal color is; a black normal font gets a
            ' white hover font.
            PrimaryHoverTextFont.col = Color.White
        End If

        If IsNothing(SecondaryHoverTextFont) Then
            SecondaryHoverTextFont = JsonConvert.DeserializeObject(Of CLogFont)(JsonConvert.SerializeObject(SecondaryTextFont))
            SecondaryHoverTextFont.col = Color.White
        End If
    End Sub

    Default Public Property Item(fieldName As String) As Object
        Get
            ' GetField matches public fields only, and by exact case, so "width" or the name of a
            ' property returns Nothing instead of throwing.
            If Not ExistItem(fieldName) Then Return Nothing

            Dim field As Reflection.FieldInfo = Me.GetType().GetField(fieldName)
            Return field.GetValue(Me)
        End Get
        Set(value As Object)
            If Not ExistItem(fieldName) Then Exit Property
            Dim field As Reflection.FieldInfo = Me.GetType().GetField(fieldName)

            ' For Newtonsoft and DLGFile deserialisation
            If value IsNot Nothing AndAlso value.GetType <> field.FieldType Then
                Dim json As String = JsonConvert.SerializeObject(value)
                value = JsonConvert.DeserializeObject(json, field.FieldType)
            End If

            field.SetValue(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' True only for a public field whose name matches exactly; properties and names that differ in
    ''' case give False.
    ''' </summary>
    Public Function ExistItem(fieldName As String) As Boolean
        Dim field As Reflection.FieldInfo = Me.GetType().GetField(fieldName)
        Return field IsNot Nothing
    End Function

    ''' <summary>
    ''' Returns True when every style key that names a field, other than Elements, serializes to the
    ''' same JSON as the current value. Keys naming no field are skipped, so an empty style matches
    ''' any configuration.
    ''' </summary>
    Public Function IsIdenticalToStyle(menuStyle As MenuStyle) As Boolean
        If IsNothing(menuStyle.Properties) Then Return False
        For Each entry As KeyValuePair(Of String, Object) In menuStyle.Properties
            ' Skipping Elements keeps a style independent of the menu's contents.
            If Not ExistItem(entry.Key) Or entry.Key = "Elements" Then Continue For

            Dim currentValue As Object = Me(entry.Key)
            Dim styleValue As Object = entry.Value
            Dim field As Reflection.FieldInfo = Me.GetType().GetField(entry.Key)
            ' Same conversion as the indexer setter; a stored Int64 715 for Width becomes Integer
            ' 715 before the comparison.
            If styleValue IsNot Nothing AndAlso styleValue.GetType <> field.FieldType Then
                Dim json As String = JsonConvert.SerializeObject(styleValue)
                styleValue = JsonConvert.DeserializeObject(json, field.FieldType)
            End If
            ' Comparing serialized text makes objects such as CLogFont match by content rather
            ' than by reference.
            If JsonConvert.SerializeObject(currentValue) <> JsonConvert.SerializeObject(styleValue) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Width, Height, KeepSameSizeInAllInstances, HasLoadedAPropertyBag and the hover fonts are not
    ''' part of this comparison; the two text fonts are compared through their JSON.
    ''' </summary>
    Public Overloads Function IsEquals(temp As MenuConfiguration, Optional compareElements As Boolean = True) As Boolean
        If IsNothing(temp) Then Return False
        IsEquals = temp.AnimationType = AnimationType _
            AndAlso temp.Type = Type _
            AndAlso temp.AutoDocking = AutoDocking _
            AndAlso temp.PrimaryBorderColor = PrimaryBorderColor _
            AndAlso temp.PrimaryBorderRadiusStyle = PrimaryBorderRadiusStyle _
            AndAlso temp.PrimaryBorderThickness = PrimaryBorderThickness _
            AndAlso temp.PrimaryBorderType = PrimaryBorderType _
            AndAlso temp.PrimaryColor = PrimaryColor _
            AndAlso temp.PrimaryGradientColor = PrimaryGradientColor _
            AndAlso temp.PrimaryGradientType = PrimaryGradientType _
            AndAlso temp.PrimaryHoverColor = PrimaryHoverColor _
            AndAlso temp.PrimaryHoverGradientColor = PrimaryHoverGradientColor _
            AndAlso temp.PrimaryHoverGradientType = PrimaryHoverGradientType _
            AndAlso temp.PrimaryRoundedCorners = PrimaryRoundedCorners _
            AndAlso temp.PrimarySpacing = PrimarySpacing _
            AndAlso temp.PrimaryTextPosition = PrimaryTextPosition _
            AndAlso temp.PrimaryShowCaret = PrimaryShowCaret _
            AndAlso temp.SecondaryBorderColor = SecondaryBorderColor _
            AndAlso temp.SecondaryBorderRadiusStyle = SecondaryBorderRadiusStyle _
            AndAlso temp.SecondaryBorderThickness = SecondaryBorderThickness _
            AndAlso temp.SecondaryBorderType = SecondaryBorderType _
            AndAlso temp.SecondaryColor = SecondaryColor _
            AndAlso temp.SecondaryGradientColor = SecondaryGradientColor _
            AndAlso temp.SecondaryGradientType = SecondaryGradientType _
            AndAlso temp.SecondaryHoverColor = SecondaryHoverColor _
            AndAlso temp.SecondaryHoverGradientColor = SecondaryHoverGradientColor _
            AndAlso temp.SecondaryHoverGradientType = SecondaryHoverGradientType _
            AndAlso temp.SecondaryRoundedCorners = SecondaryRoundedCorners _
            AndAlso temp.SecondaryTextPosition = SecondaryTextPosition _
            AndAlso temp.SecondarySpacing = SecondarySpacing _
            AndAlso temp.SecondaryShowCaret = SecondaryShowCaret _
            AndAlso JsonConvert.SerializeObject(temp.PrimaryTextFont) = JsonConvert.SerializeObject(PrimaryTextFont) _
            AndAlso JsonConvert.SerializeObject(temp.SecondaryTextFont) = JsonConvert.SerializeObject(SecondaryTextFont)

        ' Elements are serialized only after everything else has matched. Branch is marked
        ' JsonIgnore, so branches never affect the result, but element IDs do.
        If IsEquals AndAlso compareElements Then
            IsEquals = IsEquals _
                AndAlso JsonConvert.SerializeObject(temp.Elements) = JsonConvert.SerializeObject(Elements)
        End If
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        ' TryCast yields Nothing for any other type, so IsEquals returns False, and elements are
        ' always compared here.
        Return IsEquals(TryCast(obj, MenuConfiguration))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Both fields take part in IsEquals, so equal configurations get equal hashes;
        ' "horizontal" and "fade" hash "horizontalfade".
        Return (Type & AnimationType).GetHashCode()
    End Function
End Class
End Namespace
