Imports FENVELIN
''' <summary>
''' Currency names and display settings in saas_currency. No amount formatting happens here.
''' </summary>
<ALAuditableDataEntityAttribute()> Public Class CSAASCurrency : Inherits CDataEntity

    Private mlngFkCountryID As Long    'if not null this currency is unique to the specified country 
    'if null this currency can be used in any country (e.g. an International currency like the USD)
    Private mstrLocalOfficialDescription As String   'official abbreviation of the currency. See wikipedia or xe.com for official currency abbreviations. E.g. US$, Kr, R$, p. Can be NULL
    Private mstrInternationalOfficialDescription As String  'This is the international "official" abbreviation of the currency. E.g. USD, ZAR, ZWD..
    Private mstrLocalDisplayPostionRorL As String 'either an R or an L. When NULL assume R. Determines wether local abbreviation/symbol is displayed to the right or left of the amount. 
    'only applicable when symbol/abbreviation is not null
    Private mstrInternationalDisplayPostionRorL As String 'either an R or an L. When NULL assume R. Determines wether international abbreviation/symbol is displayed to the right or left of the amount
    'only applicable where symbol/abbreviation is not mull
    Private mstrLocalDescriptionSingle As String
    Private mstrLocalDescriptionPlural As String
    Private mstrInternationalDescriptionSingle As String
    Private mstrInternationalDescriptionPlural As String

    ''' <summary>
    ''' This value is not checked against the country table. It is mapped as a number.
    ''' </summary>
    Property FkCountryID As Long
        Get
            Return mlngFkCountryID
        End Get
        Set(value As Long)
            mlngFkCountryID = value
        End Set
    End Property

    Property LocalOfficialDescription As String
        Get
            Return mstrLocalOfficialDescription
        End Get
        Set(value As String)
            mstrLocalOfficialDescription = value
        End Set
    End Property

    Property InternationalOfficialDescription As String
        Get
            Return mstrInternationalOfficialDescription
        End Get
        Set(value As String)
            mstrInternationalOfficialDescription = value
        End Set
    End Property

    ''' <summary>
    ''' This is plain text and is not checked to be R or L. Callers apply the rule that a null value
    ''' means R.
    ''' </summary>
    Property LocalDisplayPostionRorL As String
        Get
            Return mstrLocalDisplayPostionRorL
        End Get
        Set(value As String)
            mstrLocalDisplayPostionRorL = value
        End Set
    End Property

    Property InternationalDisplayPostionRorL As String
        Get
            Return mstrInternationalDisplayPostionRorL
        End Get
        Set(value As String)
            mstrInternationalDisplayPostionRorL = value
        End Set
    End Property

    Property LocalDescriptionSingle As String
        Get
            Return mstrLocalDescriptionSingle
        End Get
        Set(value As String)
            mstrLocalDescriptionSingle = value
        End Set
    End Property

    Property LocalDescriptionPlural As String
        Get
            Return mstrLocalDescriptionPlural
        End Get
        Set(value As String)
            mstrLocalDescriptionPlural = value
        End Set
    End Property

    Property InternationalDescriptionSingle As String
        Get
            Return mstrInternationalDescriptionSingle
        End Get
        Set(value As String)
            mstrInternationalDescriptionSingle = value
        End Set
    End Property

    Property InternationalDescriptionPlural As String
        Get
            Return mstrInternationalDescriptionPlural
        End Get
        Set(value As String)
            mstrInternationalDescriptionPlural = value
        End Set
    End Property

    Sub New()
        MyBase.New("saas_currency", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASCurrency
    End Function

    ''' <summary>
    ''' All the text columns are mapped explicitly as Str.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("fk_country_id", "FkCountryID", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("local_official_desc", "LocalOfficialDescription", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("international_official_desc", "InternationalOfficialDescription", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("localdesc_display_R_or_L", "LocalDisplayPostionRorL", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("intdesc_display_R_or_L", "InternationalDisplayPostionRorL", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("local_desc_single", "LocalDescriptionSingle", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("local_desc_plural", "LocalDescriptionPlural", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("international_desc_single", "InternationalDescriptionSingle", CData.SQLFormatEnum.Str)
        MyBase.AddFieldPropertyMap("international_desc_plural", "InternationalDescriptionPlural", CData.SQLFormatEnum.Str)
    End Sub

    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        ' Do nothing
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    Overrides Sub AddChild(obj As Object)
        ' Do nothing
    End Sub
End Class
