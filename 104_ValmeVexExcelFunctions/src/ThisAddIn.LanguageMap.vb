' Builds the add-in's language table by filling the shared mdictLanguageMap with 210 entries, each
' keyed by an Office MsoLanguageID. Each value is a KeyValuePair whose Key holds a readable
' description and whose Value holds a short lowercase code, so readers of the map get the code
' through .Value, not .Key. Many regional variants share their base language's code, and a few
' unrelated languages share one too, so a code maps back to more than one identifier.
' SetupLanguageMap is Shared and so is the map, so the table is shared by the whole class rather
' than built per instance. Each key is added once here, so running the method again on a filled
' map would add the same keys a second time.
Imports Microsoft.Office.Interop

Partial Public Class ThisAddIn
    Implements ExcelDna.Integration.IExcelAddIn

#Region "Internal methods"
#Region "Constructor"
	'Add language during language engine creation.
	Private Shared Sub SetupLanguageMap()
		' Each line adds one key. For example, a lookup of msoLanguageIDAfrikaans returns a pair
		' with Key "Afrikaans." and Value "afr". The keys are enum members from the Office core
		' type library, written with their full namespace, so their numeric values come from that
		' library rather than from this file.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDAfrikaans, New KeyValuePair(Of String, String)("Afrikaans.", "afr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDAlbanian, New KeyValuePair(Of String, String)("Albanian.", "alb"))
		' Codes vary in length from two letters ("am") to four ("maly", "malt" further down), so
		' callers cannot assume a fixed width when parsing, padding or comparing prefixes.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDAmharic, New KeyValuePair(Of String, String)("Amharic.", "am"))
		' The codes follow this table's own scheme rather than ISO 639; for example, German is
		' "ge" and Spanish is "sp". Compare codes only against values taken from this map.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabic, New KeyValuePair(Of String, String)("Arabic.", "ar"))
		' Lines through Yemen add 15 regional Arabic identifiers, and every one of them reuses
		' "ar". Together with the base Arabic entry, 16 keys give "ar", so only the Key text or
		' the original identifier can say which region was meant.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicAlgeria, New KeyValuePair(Of String, String)("Arabic as spoken in Algeria.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicBahrain, New KeyValuePair(Of String, String)("Arabic as spoken in Bahrain.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicEgypt, New KeyValuePair(Of String, String)("Arabic as spoken in Egypt.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicIraq, New KeyValuePair(Of String, String)("Arabic as spoken in Iraq.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicJordan, New KeyValuePair(Of String, String)("Arabic as spoken in Jordan.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicKuwait, New KeyValuePair(Of String, String)("Arabic as spoken in Kuwait.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicLebanon, New KeyValuePair(Of String, String)("Arabic as spoken in Lebanon.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicLibya, New KeyValuePair(Of String, String)("Arabic as spoken in Libya.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicMorocco, New KeyValuePair(Of String, String)("Arabic as spoken in Morocco.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicOman, New KeyValuePair(Of String, String)("Arabic as spoken in Oman.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicQatar, New KeyValuePair(Of String, String)("Arabic as spoken in Qatar.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicSyria, New KeyValuePair(Of String, String)("Arabic as spoken in Syria.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicTunisia, New KeyValuePair(Of String, String)("Arabic as spoken in Tunisia.", "ar"))
		' The enum member name is abbreviated (UAE) while the description spells the country out;
		' lookups use the enum member, never the description text.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicUAE, New KeyValuePair(Of String, String)("Arabic as spoken in the United Arab Emirates.", "ar"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabicYemen, New KeyValuePair(Of String, String)("Arabic as spoken in Yemen.", "ar"))
		' Armenian gets a three-letter code, unlike the two-letter codes of its Arabic neighbours;
		' the table has no rule tying code length to anything.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArmenian, New KeyValuePair(Of String, String)("Armenian.", "arm"))
		' Assamese uses "as"; no other entry in the table uses that code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDAssamese, New KeyValuePair(Of String, String)("Assamese.", "as"))
		' The two Azeri script variants get different codes. "cyr" here is not the "cy" used later
		' for Serbian and Uzbek Cyrillic, so a check for Cyrillic script by code must accept both
		' strings.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDAzeriCyrillic, New KeyValuePair(Of String, String)("Azeri-Cyrillic.", "cyr"))
		' Azeri-Latin uses "la", the same code as the Latin language entry further down, so "la"
		' alone does not tell the Latin language apart from Azeri written in Latin script.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDAzeriLatin, New KeyValuePair(Of String, String)("Azeri-Latin.", "la"))
		' Basque is "ba"; Bengali two lines below is "be", so adjacent languages cannot be told
		' apart by first letter alone.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBasque, New KeyValuePair(Of String, String)("Basque.", "ba"))
		' Belgian Dutch shares "du" with the plain Dutch entry, so both collapse to the same code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBelgianDutch, New KeyValuePair(Of String, String)("Belgian Dutch.", "du"))
		' Belgian French joins the French group under "fr", even though its enum member name
		' starts with Belgian rather than French and so sits apart from that group.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBelgianFrench, New KeyValuePair(Of String, String)("Belgian French.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBengali, New KeyValuePair(Of String, String)("Bengali.", "be"))
		' Bosnian is "bo", while Norwegian Bokmol further down is "bok"; a prefix match on "bo"
		' would catch both.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBosnian, New KeyValuePair(Of String, String)("Bosnian.", "bo"))
		' Brazilian Portuguese gets its own code "br" instead of the "por" used for Portuguese, so
		' code-based checks for Portuguese must accept both values, unlike the regional variants
		' of most other languages.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBrazilianPortuguese, New KeyValuePair(Of String, String)("Brazilian Portuguese.", "br"))
		' Bulgarian "bul" and Burmese "bur" share the "bu" prefix; compare whole codes, not
		' prefixes.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBulgarian, New KeyValuePair(Of String, String)("Bulgarian.", "bul"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBurmese, New KeyValuePair(Of String, String)("Burmese.", "bur"))
		' Byelorussian is "by"; the description keeps the enum member's spelling.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDByelorussian, New KeyValuePair(Of String, String)("Byelorussian.", "by"))
		' Catalan "cat" and Cherokee "che" both have three letters; Cherokee's "che" also starts
		' with "ch", the Chinese code, so prefix matching on "ch" would catch Cherokee too.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDCatalan, New KeyValuePair(Of String, String)("Catalan.", "cat"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDCherokee, New KeyValuePair(Of String, String)("Cherokee.", "che"))
		' The Hong Kong, Macao and Singapore Chinese entries all use "ch", as do Simplified and
		' Traditional Chinese further down, so five keys give "ch" and the code cannot separate
		' the scripts or regions.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDChineseHongKongSAR, New KeyValuePair(Of String, String)("Chinese as spoken in Hong Kong SAR.", "ch"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDChineseMacaoSAR, New KeyValuePair(Of String, String)("Chinese as spoken in Macao SAR.", "ch"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDChineseSingapore, New KeyValuePair(Of String, String)("Chinese as spoken in Singapore.", "ch"))
		' Croatian "cr" and Czech "cz" are distinct two-letter codes.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDCroatian, New KeyValuePair(Of String, String)("Croatian.", "cr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDCzech, New KeyValuePair(Of String, String)("Czech.", "cz"))
		' Danish "da" and Divehi "di" stand alone; no other entry reuses either code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDDanish, New KeyValuePair(Of String, String)("Danish.", "da"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDDivehi, New KeyValuePair(Of String, String)("Divehi.", "di"))
		' Dutch is the second key giving "du", after Belgian Dutch above.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDDutch, New KeyValuePair(Of String, String)("Dutch.", "du"))
		' Edo uses "ed"; it is a plain one-to-one entry like most single languages in the table.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEdo, New KeyValuePair(Of String, String)("Edo.", "ed"))
		' Lines through Zimbabwe add 14 English identifiers, all mapped to "en". No language and
		' No proofing further down also map to "en", so 16 keys give that code in total.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishAUS, New KeyValuePair(Of String, String)("English as spoken in Australia.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishBelize, New KeyValuePair(Of String, String)("English as spoken in Belize.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishCanadian, New KeyValuePair(Of String, String)("English as spoken in Canada.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishCaribbean, New KeyValuePair(Of String, String)("English as spoken in the Caribbean.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishIndonesia, New KeyValuePair(Of String, String)("English as spoken in Indonesia.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishIreland, New KeyValuePair(Of String, String)("English as spoken in Ireland.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishJamaica, New KeyValuePair(Of String, String)("English as spoken in Jamaica.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishNewZealand, New KeyValuePair(Of String, String)("English as spoken in New Zealand.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishPhilippines, New KeyValuePair(Of String, String)("English as spoken in the Philippines.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishSouthAfrica, New KeyValuePair(Of String, String)("English as spoken in South Africa.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishTrinidadTobago, New KeyValuePair(Of String, String)("English as spoken in Trinidad and Tobago.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishUK, New KeyValuePair(Of String, String)("English as spoken in the United Kingdom.", "en"))
		' US English is listed among the other regions in plain order and gets nothing special; it
		' yields "en" like every other English variant.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishUS, New KeyValuePair(Of String, String)("English as spoken in the United States.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishZimbabwe, New KeyValuePair(Of String, String)("English as spoken in Zimbabwe.", "en"))
		' Estonian is "es"; Spanish is "sp", so "es" here means Estonian only.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEstonian, New KeyValuePair(Of String, String)("Estonian.", "es"))
		' Faeroese, Farsi, Filipino and Finnish each get a distinct three-letter code starting
		' with "f", while French below uses the two-letter "fr".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFaeroese, New KeyValuePair(Of String, String)("Faeroese.", "fae"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFarsi, New KeyValuePair(Of String, String)("Farsi.", "far"))
		' The description text is stored exactly as written and may differ from the enum member
		' name; anything that shows or compares Key strings sees this text, not the member name.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFilipino, New KeyValuePair(Of String, String)("Filipina.", "fil"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFinnish, New KeyValuePair(Of String, String)("Finnish.", "fin"))
		' French and the 12 regional French lines after it all use "fr"; with Belgian French above
		' and Swiss French further down, 15 keys give "fr".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrench, New KeyValuePair(Of String, String)("French.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchCameroon, New KeyValuePair(Of String, String)("French as spoken in Cameroon.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchCanadian, New KeyValuePair(Of String, String)("French as spoken in Canada.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchCotedIvoire, New KeyValuePair(Of String, String)("French as spoken in Cote d'Ivoire.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchHaiti, New KeyValuePair(Of String, String)("French as spoken in Haiti.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchLuxembourg, New KeyValuePair(Of String, String)("French as spoken in Luxembourg.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchMali, New KeyValuePair(Of String, String)("French as spoken in Mali.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchMonaco, New KeyValuePair(Of String, String)("French as spoken in Monaco.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchMorocco, New KeyValuePair(Of String, String)("French as spoken in Morocco.", "fr"))
		' Only the description changes between regional entries; the Value stays "fr", so a region
		' is recovered from the key or the Key text, never from the code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchReunion, New KeyValuePair(Of String, String)("French as spoken in French Reunion Island.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchSenegal, New KeyValuePair(Of String, String)("French as spoken in Senegal.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchWestIndies, New KeyValuePair(Of String, String)("French as spoken in the West Indies.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrenchZaire, New KeyValuePair(Of String, String)("French as spoken in Zaire.", "fr"))
		' Frisian uses "fri", which shares its first two letters with French "fr"; only an exact
		' comparison keeps them apart.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrisianNetherlands, New KeyValuePair(Of String, String)("Frisian as spoken in the Netherlands.", "fri"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFulfulde, New KeyValuePair(Of String, String)("Fulfulde.", "fu"))
		' Irish and Scottish Gaelic share "gae", so the code alone cannot tell the two apart.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGaelicIreland, New KeyValuePair(Of String, String)("Gaelic as spoken in Ireland.", "gae"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGaelicScotland, New KeyValuePair(Of String, String)("Gaelic as spoken in Scotland.", "gae"))
		' Galician "gal" and Georgian "geo" are separate codes; Georgian's "geo" begins with the
		' German code "ge".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGalician, New KeyValuePair(Of String, String)("Galician.", "gal"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGeorgian, New KeyValuePair(Of String, String)("Georgian.", "geo"))
		' German and the three regional lines after it use "ge"; Swiss German further down adds a
		' fifth key with that code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGerman, New KeyValuePair(Of String, String)("German.", "ge"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGermanAustria, New KeyValuePair(Of String, String)("German as spoken in Austria.", "ge"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGermanLiechtenstein, New KeyValuePair(Of String, String)("German as spoken in Liechtenstein.", "ge"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGermanLuxembourg, New KeyValuePair(Of String, String)("German as spoken in Luxembourg.", "ge"))
		' Greek is "gr"; Guarani "gua" and Gujarati "guj" differ only in the third letter.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGreek, New KeyValuePair(Of String, String)("Greek.", "gr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGuarani, New KeyValuePair(Of String, String)("Guarani.", "gua"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGujarati, New KeyValuePair(Of String, String)("Gujarati.", "guj"))
		' Hausa "hau" and Hawaiian "haw" likewise differ only in the last letter, so comparisons
		' must use the full code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHausa, New KeyValuePair(Of String, String)("Hausa.", "hau"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHawaiian, New KeyValuePair(Of String, String)("Hawaiian.", "haw"))
		' Hebrew "he", Hindi "hin" and Hungarian "hu" are all distinct.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHebrew, New KeyValuePair(Of String, String)("Hebrew.", "he"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHindi, New KeyValuePair(Of String, String)("Hindi.", "hin"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHungarian, New KeyValuePair(Of String, String)("Hungarian.", "hu"))
		' Ibibio "ib", Icelandic "ic" and Igbo "ig" are separate two-letter codes.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDIbibio, New KeyValuePair(Of String, String)("Ibibio.", "ib"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDIcelandic, New KeyValuePair(Of String, String)("Icelandic.", "ic"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDIgbo, New KeyValuePair(Of String, String)("Igbo.", "ig"))
		' Indonesian "in" and Inuktitut "inu" share a prefix; Indonesian English further up is
		' "en", not "in".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDIndonesian, New KeyValuePair(Of String, String)("Indonesian.", "in"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDInuktitut, New KeyValuePair(Of String, String)("Inuktitut.", "inu"))
		' Italian "it" is also reused by Swiss Italian further down.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDItalian, New KeyValuePair(Of String, String)("Italian.", "it"))
		' Japanese "ja", Kannada "ka" and Kanuri "kan" are distinct, although "kan" begins with
		' "ka".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDJapanese, New KeyValuePair(Of String, String)("Japanese.", "ja"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKannada, New KeyValuePair(Of String, String)("Kannada.", "ka"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKanuri, New KeyValuePair(Of String, String)("Kanuri.", "kan"))
		' Kashmiri and Kashmiri in Devanagari script both use "kas", so the script variant is lost
		' in the code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKashmiri, New KeyValuePair(Of String, String)("Kashmiri.", "kas"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKashmiriDevanagari, New KeyValuePair(Of String, String)("Kashmiri in Devanagari script.", "kas"))
		' Kazakh "kaz" begins with "ka" as well, so a prefix match on "ka" would catch three
		' languages.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKazakh, New KeyValuePair(Of String, String)("Kazakh.", "kaz"))
		' Khmer, Kirghiz, Konkani and Korean each get their own code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKhmer, New KeyValuePair(Of String, String)("Khmer.", "kh"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKirghiz, New KeyValuePair(Of String, String)("Kirghiz.", "ki"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKonkani, New KeyValuePair(Of String, String)("Konkani.", "kon"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKorean, New KeyValuePair(Of String, String)("Korean.", "ko"))
		' Lao uses the whole name as its code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDLao, New KeyValuePair(Of String, String)("Lao.", "lao"))
		' Latin shares "la" with Azeri-Latin above.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDLatin, New KeyValuePair(Of String, String)("Latin.", "la"))
		' Latvian uses "lat", which Serbian Latin and Uzbek Latin further down also use, so three
		' keys give "lat" and it cannot stand for Latvian alone.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDLatvian, New KeyValuePair(Of String, String)("Latvian.", "lat"))
		' Lithuanian is "li"; Macedonian below is "mac".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDLithuanian, New KeyValuePair(Of String, String)("Lithuanian.", "li"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMacedonian, New KeyValuePair(Of String, String)("Macedonian.", "mac"))
		' The Malay-related entries use four separate codes: "maly" for Malayalam, "mab" for Malay
		' in Brunei, "mal" for Malaysian and "malt" for Maltese. A prefix match on "mal" would
		' catch three of them.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMalayalam, New KeyValuePair(Of String, String)("Malayalam.", "maly"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMalayBruneiDarussalam, New KeyValuePair(Of String, String)("Malay as spoken in Brunei Darussalam.", "mab"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMalaysian, New KeyValuePair(Of String, String)("Malaysian.", "mal"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMaltese, New KeyValuePair(Of String, String)("Maltese.", "malt"))
		' Manipuri "man", Maori "mao" and Marathi "mar" share the "ma" prefix with the entries
		' above.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDManipuri, New KeyValuePair(Of String, String)("Manipuri.", "man"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMaori, New KeyValuePair(Of String, String)("Maori.", "mao"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMarathi, New KeyValuePair(Of String, String)("Marathi.", "mar"))
		' Mexican Spanish is keyed by a member whose name begins with Mexican, so it sits here
		' rather than in the Spanish group below, yet it still yields "sp". With the 19 Spanish
		' lines further down, 20 keys give "sp".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMexicanSpanish, New KeyValuePair(Of String, String)("Spanish as spoken in Mexico.", "sp"))
		' msoLanguageIDMixed is the identifier Office reports for text in more than one language;
		' it gets its own code "mi" instead of falling back to a real language.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMixed, New KeyValuePair(Of String, String)("Mixed languages.", "mi"))
		' Mongolian "mo" and Nepali "ne" are plain one-to-one entries.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDMongolian, New KeyValuePair(Of String, String)("Mongolian.", "mo"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDNepali, New KeyValuePair(Of String, String)("Nepali.", "ne"))
		' No language and No proofing both map to "en", so anything that uses the code treats text
		' with no language set, or marked for no proofing, as English. Their descriptions still
		' show the real setting.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDNone, New KeyValuePair(Of String, String)("No language specified.", "en"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDNoProofing, New KeyValuePair(Of String, String)("No proofing requested.", "en"))
		' The two Norwegian written forms get unrelated codes, "bok" and "ny", rather than a
		' shared Norwegian code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDNorwegianBokmol, New KeyValuePair(Of String, String)("Bokmol as spoken in Norway.", "bok"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDNorwegianNynorsk, New KeyValuePair(Of String, String)("Nynorsk as spoken in Norway.", "ny"))
		' Oriya "or" and Oromo "oro" share a prefix; Pashto is "pa" and Polish "pol".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDOriya, New KeyValuePair(Of String, String)("Oriya.", "or"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDOromo, New KeyValuePair(Of String, String)("Oromo.", "oro"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDPashto, New KeyValuePair(Of String, String)("Pashto.", "pa"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDPolish, New KeyValuePair(Of String, String)("Polish.", "pol"))
		' Portuguese uses "por"; Brazilian Portuguese above uses "br".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDPortuguese, New KeyValuePair(Of String, String)("Portuguese.", "por"))
		' Punjabi is "pu".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDPunjabi, New KeyValuePair(Of String, String)("Punjabi.", "pu"))
		' The three Quechua regions all give "qu".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDQuechuaBolivia, New KeyValuePair(Of String, String)("Quechua as spoken in Bolivia.", "qu"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDQuechuaEcuador, New KeyValuePair(Of String, String)("Quechua as spoken in Ecuador.", "qu"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDQuechuaPeru, New KeyValuePair(Of String, String)("Quechua as spoken in Peru.", "qu"))
		' Rhaeto-Romanic uses "rh".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRhaetoRomanic, New KeyValuePair(Of String, String)("Rhaeto-Romanic.", "rh"))
		' Romanian and Romanian as spoken in Moldova both give "ro"; Russian and its Moldova
		' variant below both give "ru".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRomanian, New KeyValuePair(Of String, String)("Romanian.", "ro"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRomanianMoldova, New KeyValuePair(Of String, String)("Romanian as spoken in Moldova.", "ro"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRussian, New KeyValuePair(Of String, String)("Russian.", "ru"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRussianMoldova, New KeyValuePair(Of String, String)("Russian as spoken in Moldova.", "ru"))
		' Sami/Lappish "sa" and Sanskrit "san" share a prefix; Sepedi is "sep".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSamiLappish, New KeyValuePair(Of String, String)("Sami/Lappish.", "sa"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSanskrit, New KeyValuePair(Of String, String)("Sanskrit.", "san"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSepedi, New KeyValuePair(Of String, String)("Sepedi.", "sep"))
		' Serbian Cyrillic uses "cy" and Serbian Latin uses "lat"; Uzbek further down repeats the
		' same pair, so these script codes are shared between Serbian and Uzbek.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSerbianCyrillic, New KeyValuePair(Of String, String)("Serbian/Cyrillic.", "cy"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSerbianLatin, New KeyValuePair(Of String, String)("Serbian/Latin.", "lat"))
		' Sesotho is "se"; Sepedi's "sep" above begins with the same two letters.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSesotho, New KeyValuePair(Of String, String)("Sesotho.", "se"))
		' Simplified Chinese is the fourth of the five keys giving "ch".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSimplifiedChinese, New KeyValuePair(Of String, String)("Simplified Chinese.", "ch"))
		' Sindhi and Sindhi as spoken in Pakistan share "si"; Sinhalese is "sin".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSindhi, New KeyValuePair(Of String, String)("Sindhi.", "si"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSindhiPakistan, New KeyValuePair(Of String, String)("Sindhi as spoken in Pakistan.", "si"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSinhalese, New KeyValuePair(Of String, String)("Sinhalese.", "sin"))
		' Slovak "sl" and Slovenian "slo" share a prefix, so comparisons must use the whole code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSlovak, New KeyValuePair(Of String, String)("Slovak.", "sl"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSlovenian, New KeyValuePair(Of String, String)("Slovenian.", "slo"))
		' Somali "so" and Sorbian "sor" also share a prefix.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSomali, New KeyValuePair(Of String, String)("Somali.", "so"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSorbian, New KeyValuePair(Of String, String)("Sorbian.", "sor"))
		' Spanish and the 18 lines after it, through Venezuela, all give "sp". Modern Sort is
		' included, although it is a sort order rather than a region.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanish, New KeyValuePair(Of String, String)("Spanish.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishArgentina, New KeyValuePair(Of String, String)("Spanish as spoken in Argentina.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishBolivia, New KeyValuePair(Of String, String)("Spanish as spoken in Bolivia.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishChile, New KeyValuePair(Of String, String)("Spanish as spoken in Chile.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishColombia, New KeyValuePair(Of String, String)("Spanish as spoken in Colombia.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishCostaRica, New KeyValuePair(Of String, String)("Spanish as spoken in Costa Rica.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishDominicanRepublic, New KeyValuePair(Of String, String)("Spanish as spoken in the Dominican Republic.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishEcuador, New KeyValuePair(Of String, String)("Spanish as spoken in Ecuador.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishElSalvador, New KeyValuePair(Of String, String)("Spanish as spoken in El Salvador.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishGuatemala, New KeyValuePair(Of String, String)("Spanish as spoken in Guatemala.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishHonduras, New KeyValuePair(Of String, String)("Spanish as spoken in Honduras.", "sp"))
		' Spanish Modern Sort differs from Spanish only in collation, and the map keeps just the
		' description text to mark that difference.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishModernSort, New KeyValuePair(Of String, String)("Spanish (Modern Sort).", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishNicaragua, New KeyValuePair(Of String, String)("Spanish as spoken in Nicaragua.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishPanama, New KeyValuePair(Of String, String)("Spanish as spoken in Panama.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishParaguay, New KeyValuePair(Of String, String)("Spanish as spoken in Paraguay.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishPeru, New KeyValuePair(Of String, String)("Spanish as spoken in Peru.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishPuertoRico, New KeyValuePair(Of String, String)("Spanish as spoken in Puerto Rico.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishUruguay, New KeyValuePair(Of String, String)("Spanish as spoken in Uruguay.", "sp"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanishVenezuela, New KeyValuePair(Of String, String)("Spanish as spoken in Venezuela.", "sp"))
		' Swahili, Swedish and Swedish as spoken in Finland all use "sw", so unrelated languages
		' share this code; use the key or the Key text to tell Swahili from Swedish.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwahili, New KeyValuePair(Of String, String)("Swahili.", "sw"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwedish, New KeyValuePair(Of String, String)("Swedish.", "sw"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwedishFinland, New KeyValuePair(Of String, String)("Swedish as spoken in Finland.", "sw"))
		' The Swiss entries are keyed by members whose names begin with Swiss, but they join the
		' French, German and Italian groups under "fr", "ge" and "it".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwissFrench, New KeyValuePair(Of String, String)("French as spoken in Switzerland.", "fr"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwissGerman, New KeyValuePair(Of String, String)("German as spoken in Switzerland.", "ge"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwissItalian, New KeyValuePair(Of String, String)("Italian as spoken in Switzerland.", "it"))
		' Syriac is "sy"; Tajik below is "ta".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSyriac, New KeyValuePair(Of String, String)("Syriac.", "sy"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTajik, New KeyValuePair(Of String, String)("Tajik.", "ta"))
		' Tamazight and its Latin-script variant get different codes, "taz" and "tal", unlike most
		' script variants in the table, which share a code with their base language.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTamazight, New KeyValuePair(Of String, String)("Tamazight.", "taz"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTamazightLatin, New KeyValuePair(Of String, String)("Tamazight (Latin).", "tal"))
		' Tamil "tam", Tatar "tat" and the Tamazight codes all begin with "ta", as does Tajik's
		' own code, so prefix matching on "ta" catches five languages.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTamil, New KeyValuePair(Of String, String)("Tamil.", "tam"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTatar, New KeyValuePair(Of String, String)("Tatar.", "tat"))
		' Telugu "te", Thai "th" and Tibetan "ti" are distinct two-letter codes.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTelugu, New KeyValuePair(Of String, String)("Telugu.", "te"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDThai, New KeyValuePair(Of String, String)("Thai.", "th"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTibetan, New KeyValuePair(Of String, String)("Tibetan.", "ti"))
		' Tigrigna in Eritrea and Ethiopia share "tig", which begins with Tibetan's "ti".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTigrignaEritrea, New KeyValuePair(Of String, String)("Tigrigna as spoken in Eritrea.", "tig"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTigrignaEthiopic, New KeyValuePair(Of String, String)("Tigrigna as spoken in Ethiopia.", "tig"))
		' Traditional Chinese is the last of the five keys giving "ch", the same as Simplified.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTraditionalChinese, New KeyValuePair(Of String, String)("Traditional Chinese.", "ch"))
		' Tsonga "ts" and Tswana "tsw" share a prefix.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTsonga, New KeyValuePair(Of String, String)("Tsonga.", "ts"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTswana, New KeyValuePair(Of String, String)("Tswana.", "tsw"))
		' Turkish "tu" and Turkmen "tum" share a prefix.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTurkish, New KeyValuePair(Of String, String)("Turkish.", "tu"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTurkmen, New KeyValuePair(Of String, String)("Turkmen.", "tum"))
		' Ukrainian "uk" and Urdu "ur" are plain one-to-one entries.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDUkrainian, New KeyValuePair(Of String, String)("Ukrainian.", "uk"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDUrdu, New KeyValuePair(Of String, String)("Urdu.", "ur"))
		' The Uzbek script variants reuse "cy" and "lat" from the Serbian entries, so neither code
		' points to a single language.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDUzbekCyrillic, New KeyValuePair(Of String, String)("Uzbek (Cyrillic).", "cy"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDUzbekLatin, New KeyValuePair(Of String, String)("Uzbek (Latin).", "lat"))
		' Venda, Vietnamese, Welsh and Xhosa each get their own two-letter code.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDVenda, New KeyValuePair(Of String, String)("Venda.", "ve"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDVietnamese, New KeyValuePair(Of String, String)("Vietnamese.", "vi"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDWelsh, New KeyValuePair(Of String, String)("Welsh.", "we"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDXhosa, New KeyValuePair(Of String, String)("Xhosa.", "xh"))
		' Yi "yi" and Yiddish "yid" share a prefix; Yoruba is "yo".
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDYi, New KeyValuePair(Of String, String)("Yi.", "yi"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDYiddish, New KeyValuePair(Of String, String)("Yiddish.", "yid"))
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDYoruba, New KeyValuePair(Of String, String)("Yoruba.", "yo"))
		' This is the last of the 210 entries. Any MsoLanguageID not listed in this method has no
		' key in the map, so a lookup for it finds nothing here.
		mdictLanguageMap.Add(Microsoft.Office.Core.MsoLanguageID.msoLanguageIDZulu, New KeyValuePair(Of String, String)("Zulu", "zu"))
	End Sub
#End Region
#End Region

End Class
