''' <summary>
''' Base for report columns, carrying identity, naming, ordering and a custom tag, most of it mapped
''' to XML attributes. Anyone can read ID, but it can only be assigned through ColumnID from derived
''' classes or this assembly, and it is left out of serialization. The two design display names fall
''' back in a chain: DesignDisplayName, then DesignDisplayNameCalc, then Name.
''' </summary>
Public MustInherit Class ColumnBase
    Private mstrColDesc As String
    Private mstrID As String
    Private mstrAlias As String
    Private mintOrdinal As Integer
    Private mstrCustomTag As String
    Private mstrName As String

    Private mstrDesignDisplayNameCalc As String
    Private mstrDesignDisplayName As String 'for UI purposes only

    <UserDisplayInvisible, Xml.Serialization.XmlIgnore>
    Public ReadOnly Property ID As String
        Get
            Return mstrID
        End Get
    End Property

    ''' <summary>
    ''' Write-only setter paired with the read-only ID, so only subclasses and assembly code can
    ''' assign an identity.
    ''' </summary>
    <UserDisplayInvisible, Xml.Serialization.XmlIgnore>
    Protected Friend WriteOnly Property ColumnID As String
        Set(ValueIn As String)
            mstrID = ValueIn
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("name")>
    Public Property Name As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("designdisplaynamecalc")>
    Public Property DesignDisplayNameCalc As String
        Get
            ' Null or empty falls back to Name. Because the serializer reads this getter, an unset
            ' value is written out as the Name.
            If String.IsNullOrEmpty(mstrDesignDisplayNameCalc) Then
                Return Name
            End If

            Return mstrDesignDisplayNameCalc
        End Get
        Set(value As String)
            mstrDesignDisplayNameCalc = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Property DesignDisplayName As String
        Get
            ' Example: with only Name set to Sales, both display names return Sales. Setting
            ' DesignDisplayNameCalc to Total makes this return Total until a value is set here.
            If String.IsNullOrEmpty(mstrDesignDisplayName) Then
                Return DesignDisplayNameCalc
            End If

            Return mstrDesignDisplayName
        End Get
        Set(value As String)
            mstrDesignDisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' With no Xml attribute mark, this public property is serialized as a child element rather
    ''' than an attribute.
    ''' </summary>
    <UserDisplayInvisible>
    Public Property AliasName As String
        Get
            Return mstrAlias
        End Get
        Set(ByVal value As String)
            mstrAlias = value
        End Set
    End Property

    <UserDisplayInvisible>
    Public Property Description As String
        Get
            Return mstrColDesc
        End Get
        Set(ByVal value As String)
            mstrColDesc = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("ordinal"), UserDisplayInvisible>
    Public Property ColumnSetOrder As Integer
        Get
            Return mintOrdinal
        End Get
        Set(ByVal value As Integer)
            mintOrdinal = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute("customtag"), UserDisplayInvisible>
    Public Property CustomTag As String
        Get
            Return mstrCustomTag
        End Get
        Set(ByVal value As String)
            mstrCustomTag = value
        End Set
    End Property
End Class
