''' <summary>
''' Describes, as DataSchema objects, the column layouts of the address and street files the program
''' loads, and how their columns feed a shared set of target names such as OSAPR, HouseNumber,
''' Street, PostCode, Easting and Northing. getSchema is the entry point: a format name, plus a
''' record-type number for formats split into several record types, selects one load function, and
''' any other combination returns Nothing. Single-record load functions declare each column in order
''' with addSrcField, then map a column or a composed SQL expression onto a target with
''' addMatchField. The Full and Street functions instead tag each mapping with a record type and
''' chain the per-record tables with addLinkField. Each call builds a new DataSchema, and the module
''' holds no state.
''' </summary>
Module PredefinedSchemas
    ''' <summary>
    ''' Chooses a load function first by format name and then, for the multi-record formats, by
    ''' RecType. The single-layout formats ignore RecType. RecType defaults to -1, which matches no
    ''' inner Case, so a multi-record name given without RecType drops out of both Select blocks and
    ''' reaches Return Nothing. For example, getSchema("AddressBase Premium") gives Nothing, while
    ''' getSchema("AddressBase Premium", 24) gives loadABPr_24(). An unknown name also gives
    ''' Nothing, so a caller cannot tell the two failures apart from the result.
    ''' </summary>
    Public Function getSchema(strSchemaName As String, Optional RecType As Integer = -1) As DataSchema
        Select Case strSchemaName
            Case "Address Point"
                Return loadAP()
            Case "Address Layer"
                Return loadAL()
            Case "Address Layer 2"
                Return loadAL2()
            Case "AddressBase Basic"
                Return loadAB()
            Case "AddressBase Plus"
                ' Here the two record types use nearly identical 72-column layouts. 0 maps the
                ' PAON/SAON, STREET_DESCRIPTION and TOWN_NAME columns and reads every row. 1 maps
                ' the BUILDING_NAME, THOROUGHFARE_NAME and POST_TOWN style columns and filters
                ' rows on POSTAL_ADDRESS_TYPE. Any other value, including the default -1, falls
                ' through to Nothing.
                Select Case RecType
                    Case 0
                        Return loadABPl_NLPG()
                    Case 1
                        Return loadABPl_RM()
                End Select
            Case "AddressBase Premium"
                ' The values 11, 15, 21, 24, 28 and 31 each return the layout of that one record
                ' type. They are the same numbers that loadABPr_Full and loadABPr_Street pass as
                ' the first argument of addMatchField and embed in the tmpInput table names. 0
                ' returns the joined address schema and 1 the joined street schema.
                Select Case RecType
                    Case 0
                        Return loadABPr_Full()
                    Case 1
                        Return loadABPr_Street()
                    Case 11
                        Return loadABPr_11()
                    Case 15
                        Return loadABPr_15()
                    Case 21
                        Return loadABPr_21()
                    Case 24
                        Return loadABPr_24()
                    Case 28
                        Return loadABPr_28()
                    Case 31
                        Return loadABPr_31()
                End Select
            Case "NLPG 6.3"
                ' This version has no case 1 or 15. Its joined schema, loadDTF63_Full, takes
                ' street names from record 11, whose 6.3 layout carries STREET_DESCRIPTOR and
                ' COUNTY_NAME itself, and no street-only joined schema is offered.
                Select Case RecType
                    Case 0
                        Return loadDTF63_Full()
                    Case 11
                        Return loadDTF63_11()
                    Case 21
                        Return loadDTF63_21()
                    Case 24
                        Return loadDTF63_24()
                End Select
            Case "NLPG 7.3", "NLPG 7.3.3.1"
                Select Case RecType
                    Case 0
                        Return loadDTF73_Full()
                    Case 1
                        Return loadDTF73_Street()
                    Case 11
                        Return loadDTF73_11()
                    Case 15
                        Return loadDTF73_15()
                    Case 21
                        Return loadDTF73_21()
                    Case 24
                        Return loadDTF73_24()
                End Select

        End Select
        ' Reached whenever no Case returns, which covers unknown names and unsupported record
        ' types alike. No exception is raised here.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds twenty two-letter source columns, each paired with one target in the same order. This
    ''' is the only layout built with 1 as the third constructor argument. It shares the
    ''' separator-free YYYYMMDD pattern only with the NLPG 6.3 layouts.
    ''' </summary>
    Public Function loadAP() As DataSchema
        Dim dsAP As DataSchema
        ' The first argument, 20, equals the number of addSrcField calls below.
        dsAP = New DataSchema(20, "YYYYMMDD", 1)

        With dsAP
            .addSrcField("OA", "System.String", 18)     '---> OSAPR
            .addSrcField("DP", "System.String", 100)    '---> Department
            .addSrcField("PB", "System.String", 6)      '---> POBoxNum
            .addSrcField("ON", "System.String", 100)     '---> Organisation
            ' In this module a width of -1 appears only on Integer, Double and Date columns. Every
            ' String column states a length, as TN and DR do with 80.
            .addSrcField("BN", "System.Integer", -1)   '---> HouseNumber
            .addSrcField("SB", "System.String", 100)    '---> SubBuilding
            .addSrcField("BD", "System.String", 100)    '---> BuildingName
            .addSrcField("TN", "System.String", 80)      '---> Street (used for Polygon Matching)
            .addSrcField("DR", "System.String", 80)     '---> DependentThoroughfare
            .addSrcField("PT", "System.String", 50)     '---> PostTown
            .addSrcField("DL", "System.String", 50)     '---> DependentLocality
            .addSrcField("DD", "System.String", 50)     '---> DoubleDependentLocality
            .addSrcField("CN", "System.String", 50)     '---> CountyName
            .addSrcField("PC", "System.String", 10)     '---> PostCode
            .addSrcField("XCOORD", "System.Integer", -1)   '---> Easting
            .addSrcField("YCOORD", "System.Integer", -1)   '---> Northing
            .addSrcField("SF", "System.Integer", -1)   '---> AddressPO
            ' CT is one character, and CD and RV are eight characters, the length of a value in
            ' the YYYYMMDD pattern. Both are declared as strings rather than as Date or Integer
            ' columns.
            .addSrcField("CT", "System.String", 1)      '---> ChangeType
            .addSrcField("CD", "System.String", 8)      '---> ChangeDate
            .addSrcField("RV", "System.String", 8)      '---> RMVersion

            ' Among the layouts that declare source columns, this is the only one in which every
            ' source column has a match entry; the others load extra columns that feed no target.
            ' The match order mirrors the source order, which keeps the two lists easy to compare
            ' when editing.
            .addMatchField("OA", "OSAPR")
            .addMatchField("DP", "Department")
            .addMatchField("PB", "POBoxNum")
            .addMatchField("ON", "Organisation")
            .addMatchField("BN", "HouseNumber")
            .addMatchField("SB", "SubBuilding")
            .addMatchField("BD", "BuildingName")
            .addMatchField("TN", "Street")
            .addMatchField("DR", "DependentThoroughfare")
            .addMatchField("PT", "PostTown")
            .addMatchField("DL", "DependentLocality")
            .addMatchField("DD", "DoubleDependentLocality")
            .addMatchField("CN", "CountyName")
            .addMatchField("PC", "PostCode")
            .addMatchField("XCOORD", "Easting")
            .addMatchField("YCOORD", "Northing")
            .addMatchField("SF", "AddressPO")
            .addMatchField("CT", "ChangeType")
            .addMatchField("CD", "ChangeDate")
            .addMatchField("RV", "RMVersion")

        End With

        Return dsAP

    End Function

    ''' <summary>
    ''' Applies only constructor settings, the same 25 and YYYY-MM-DD that loadAB uses. No source,
    ''' match, link or filter entries are added, so the returned schema declares no columns.
    ''' </summary>
    Public Function loadAL() As DataSchema
        Dim dsAL As DataSchema
        dsAL = New DataSchema(25, "YYYY-MM-DD", 10)
        Return dsAL
    End Function

    ''' <summary>
    ''' Builds a long column list grouped by prefix (OS_, RM_, VO_, LA_, NLUD_). Only some of it is
    ''' mapped: the OS_APR key, the RM_DP address block, the OS_X/OS_Y coordinates, OS_SF_PQA, two
    ''' OS_A change columns and RM_P_DATE. A row filter restricts input by OS_THEME, which is also
    ''' the first column declared.
    ''' </summary>
    Public Function loadAL2() As DataSchema
        Dim dsAL2 As DataSchema

        dsAL2 = New DataSchema(99, "YYYY-MM-DD", 10)
        ' Convert.ToChar(34) is the double-quote character, so the filter text reads OS_THEME =
        ' "Postal" with the value quoted. loadABPl_RM gets the same quoting by doubling quote
        ' marks inside a single literal.
        dsAL2.setFilter("OS_THEME = " & Convert.ToChar(34) & "Postal" & Convert.ToChar(34))

        With dsAL2
            '0

            .addSrcField("OS_THEME", "System.String", 20)
            .addSrcField("OS_A_TOID", "System.String", 20)
            .addSrcField("OS_APR", "System.String", 20)         '<=== XG_OSAPR
            .addSrcField("RM_UDPRN", "System.String", 10)
            .addSrcField("RM_UMRRN", "System.String", 10)
            .addSrcField("RM_ADD_KEY", "System.String", 10)
            .addSrcField("RM_ORG_KEY", "System.Integer", 10)

            .addSrcField("VO_C_UARN", "System.String", 20)
            .addSrcField("VO_N_UARN", "System.String", 20)
            .addSrcField("OS_RA_TOID", "System.String", 20)
            .addSrcField("OS_R_OSAPR", "System.String", 20)
            .addSrcField("OS_RT_TOID", "System.String", 20)
            .addSrcField("OS_RC_TOID", "System.String", 20)
            .addSrcField("OS_RL_TOID", "System.String", 20)
            .addSrcField("OS_RR_TOID", "System.String", 20)

            .addSrcField("RM_R_UDPRN", "System.String", 10)
            .addSrcField("RM_RA_KEY", "System.String", 10)
            .addSrcField("RM_RO_KEY", "System.String", 10)
            '30
            .addSrcField("OS_A_TOIDV", "System.Integer", -1)
            ' OS_A_RFC1 and OS_A_CD1 feed ChangeType and ChangeDate below. The second pair,
            ' OS_A_RFC2 and OS_A_CD2, is loaded but mapped to nothing.
            .addSrcField("OS_A_RFC1", "System.String", 30)
            .addSrcField("OS_A_CD1", "System.String", 10)
            .addSrcField("OS_A_RFC2", "System.String", 30)
            .addSrcField("OS_A_CD2", "System.String", 10)
            .addSrcField("OS_A_TOIDD", "System.String", 10)
            .addSrcField("OS_T_TOIDV", "System.Integer", -1)
            .addSrcField("OS_C_TOIDV", "System.Integer", -1)
            .addSrcField("OS_L_TOIDV", "System.Integer", -1)
            .addSrcField("OS_R_TOIDV", "System.Integer", -1)
            ' RM_P_DATE is the source of RMVersion. At 10 characters it fits a value in the
            ' YYYY-MM-DD pattern passed to the constructor.
            .addSrcField("RM_P_DATE", "System.String", 10)
            '41
            .addSrcField("OS_BS_SAON", "System.String", 110)    '<=== XG_SUBBUILDINGNAME 
            .addSrcField("OS_BS_PAON", "System.String", 200)    '<=== XG_BUILDINGNAME + XG_BUILDINGNUMBER
            .addSrcField("OS_BS_STRE", "System.String", 80)
            .addSrcField("OS_BS_LOCA", "System.String", 80)
            .addSrcField("OS_BS_TOWN", "System.String", 60)
            .addSrcField("OS_BS_LA", "System.String", 100)
            .addSrcField("OS_BS_PC", "System.String", 10)
            .addSrcField("OS_AL_SB", "System.String", 30)
            .addSrcField("OS_AL_BD", "System.String", 50)
            .addSrcField("OS_AL_BN", "System.Integer", -1)        '<=== XG_BUILDINGNUMBER
            .addSrcField("OS_AL_DR", "System.String", 80)
            .addSrcField("OS_AL_TN", "System.String", 80)
            '51
            .addSrcField("RM_DP_ON", "System.String", 60)       '<=== XG_ORGANISATION
            .addSrcField("RM_DP_DP", "System.String", 60)       '<=== XG_DEPARTMENT
            .addSrcField("RM_DP_PB", "System.String", 6)        '<=== XG_POBOXNUM
            .addSrcField("RM_DP_SB", "System.String", 30)       '<=== XG_SUBBUILDINGNAME
            .addSrcField("RM_DP_BD", "System.String", 50)       '<=== XG_BUILDINGNAME
            .addSrcField("RM_DP_BN", "System.Integer", -1)     '<=== XG_BUILDINGNUMER
            .addSrcField("RM_DP_DR", "System.String", 80)       '<=== XG_DEPTHOROUGHFARE
            .addSrcField("RM_DP_TN", "System.String", 80)       '<=== XG_STREET (used for Polygon Matching)
            .addSrcField("RM_DP_DD", "System.String", 35)       '<=== XG_DOUBLEDEPLOC
            .addSrcField("RM_DP_DL", "System.String", 35)       '<=== XG_DEPLOC
            .addSrcField("RM_DP_PT", "System.String", 30)       '<=== XG_POSTTOWN
            .addSrcField("RM_DP_PC", "System.String", 10)       '<=== XG_POSTCODE
            '61
            .addSrcField("RM_DP_PCT", "System.String", 5)
            .addSrcField("RM_DP_DPS", "System.String", 2)
            .addSrcField("RM_WDP_DR", "System.String", 80)   '<=== XG_WELSHDEPTHOROUGHFARE
            .addSrcField("RM_WDP_TN", "System.String", 80)   '<=== XG_WELSHSTREET
            .addSrcField("RM_WDP_DD", "System.String", 35)   '<=== XG_WELSHDOUBLEDEPLOC
            .addSrcField("RM_WDP_DL", "System.String", 35)   '<=== XG_WELSHDEPLOC
            .addSrcField("RM_WDP_PT", "System.String", 30)   '<=== XG_WELSHPOSTTOWN
            .addSrcField("RM_AL_AKA", "System.String", 50)
            .addSrcField("RM_AL_BD", "System.String", 50)
            .addSrcField("RM_AL_DP", "System.String", 50)
            .addSrcField("RM_AL_OD", "System.String", 50)
            .addSrcField("RM_AL_OR", "System.String", 50)
            .addSrcField("RM_AL_TN", "System.String", 50)
            .addSrcField("RM_AL_WA", "System.String", 50)
            '71
            .addSrcField("RM_TPO_ON", "System.String", 60)
            .addSrcField("RM_TPO_PB", "System.String", 6)
            .addSrcField("RM_TPO_GA", "System.String", 255)
            .addSrcField("RM_TPO_PC", "System.String", 10)
            .addSrcField("RM_MR_ON", "System.String", 60)
            .addSrcField("RM_MR_DP", "System.String", 60)
            .addSrcField("RM_MR_SB", "System.String", 30)
            .addSrcField("RM_MR_BD", "System.String", 50)
            .addSrcField("RM_MR_BN", "System.Integer", -1)
            .addSrcField("RM_MR_DR", "System.String", 80)
            .addSrcField("RM_MR_TN", "System.String", 80)
            '82
            .addSrcField("RM_MR_DD", "System.String", 35)
            .addSrcField("RM_MR_DL", "System.String", 35)
            .addSrcField("RM_MR_PT", "System.String", 30)
            .addSrcField("RM_MR_PC", "System.String", 10)

            '86
            .addSrcField("VO_NDR_FN", "System.String", 50)
            '87
            .addSrcField("OS_PB_FLAG", "System.String", 2)
            '88
            .addSrcField("RM_MOC", "System.Integer", -1)
            '89
            .addSrcField("LA_C", "System.Integer", -1)
            '90
            .addSrcField("OS_X", "System.Double", -1)      '<=== XG_EASTING
            .addSrcField("OS_Y", "System.Double", -1)      '<=== XG_NORTHING

            .addSrcField("OS_SF_MS", "System.String", 37)
            .addSrcField("OS_SF_PS", "System.String", 10)
            '94
            .addSrcField("OS_SF_PQA", "System.String", 20)
            ' OS_SF_PQA is the column mapped to AddressPO. loadAP fills that target from its
            ' integer SF column, and the AddressBase layouts fill it from RPC.
            .addSrcField("OS_SF_PQ", "System.String", 20)
            .addSrcField("OS_SF_ST", "System.String", 18)
            '97
            .addSrcField("OS_SRS", "System.String", 5)

            .addSrcField("OS_CLASS", "System.String", 120)
            .addSrcField("NLUD_CLASS", "System.String", 4)
            .addSrcField("VO_P_CLASS", "System.String", 5)
            .addSrcField("VO_S_CLASS", "System.String", 4)
            .addSrcField("OS_C_CONF", "System.Integer", -1)
            '103

            .addMatchField("OS_APR", "OSAPR")
            ' Covers every target that loadAP maps except CountyName. ChangeType and ChangeDate
            ' come from the OS_A change columns rather than a one-letter code and a date column.
            .addMatchField("RM_DP_DP", "Department")
            .addMatchField("RM_DP_PB", "POBoxNum")
            .addMatchField("RM_DP_ON", "Organisation")
            .addMatchField("RM_DP_BN", "HouseNumber")
            .addMatchField("RM_DP_SB", "SubBuilding")
            .addMatchField("RM_DP_BD", "BuildingName")
            .addMatchField("RM_DP_TN", "Street")
            .addMatchField("RM_DP_DR", "DependentThoroughfare")
            .addMatchField("RM_DP_PT", "PostTown")
            .addMatchField("RM_DP_DL", "DependentLocality")
            .addMatchField("RM_DP_DD", "DoubleDependentLocality")
            .addMatchField("RM_DP_PC", "PostCode")
            .addMatchField("OS_X", "Easting")
            .addMatchField("OS_Y", "Northing")
            .addMatchField("OS_SF_PQA", "AddressPO")
            .addMatchField("OS_A_RFC1", "ChangeType")
            .addMatchField("OS_A_CD1", "ChangeDate")
            .addMatchField("RM_P_DATE", "RMVersion")


        End With

        Return dsAL2

    End Function

    ''' <summary>
    ''' Builds 25 columns whose names and order follow the table in the comment block below. UPRN is
    ''' the integer key that feeds OSAPR, and the four date columns are typed as Date.
    ''' </summary>
    Public Function loadAB() As DataSchema
        Dim dsAB As DataSchema

        ' 25 equals both the number of rows in the table below and the number of addSrcField
        ' calls.
        dsAB = New DataSchema(25, "YYYY-MM-DD", 10)

        '            Field_Name	        MinWidth	MaxWidth	Data_Type	Max_Occurs	Processing_Pass	dms_begpos  dms_endpos  OS_End_Pos
        '0	UPRN	9	9	Integer	1	85	                    87	        94	        134
        '1	OS_ADDRESS_TOID	    16	16	String	1	1	                    95	        110	        150
        '2	RM_UDPRN	    1	8	String	1	1	                    111	        126	        166
        '3	ORGANISATION_NAME	0	60	String	1	1	                    127	        186	        226
        '4	DEPARTMENT_NAME	    0	60	String	1	1	                    187	        246	        286
        '5	PO_BOX_NUMBER	    0	6	String	1	1	                    247	        252	        292
        '6	BUILDING_NAME	    0	50	String	1	1	                    253	        302	        342
        '7	SUB_BUILDING_NAME	0	50	String	1	1	                    303	        352	        392
        '8	BUILDING_NUMBER	    0	9	Integer	1	1	                    353	        361	        401
        '9	DEPENDENT_THOROUGHFARE_NAME	0	80	String	1	1	        362	        441	        481
        '10	THOROUGHFARE_NAME	0	80	String	1	1	                    442	        521	        561
        '11	POST_TOWN	        0	30	String	1	1	                    522	        551	        561
        '12	DOUBLE_DEPENDENT_LOCALITY	0	35	String	1	1	        552	        586	        626
        '13	DEPENDENT_LOCALITY	0	35	String	1	1	                    587	        621	        661
        '14	POSTCODE	        0	8	String	1	1	                    622	        629	        669
        '15	POSTCODE_TYPE	    1	1	String	1	1	                    630	        630	        670
        '16	X_COORDINATE	    6	15	Double	1	1	                    631	        645	        685
        '17	Y_COORDINATE	    6	15	Double	1	1	                    646	        660	        700
        '18	RPC	                1	1	Integer	1	1	                    661	        661	        701
        '19	CHANGE_TYPE	        1	1	String	1	1	                    662	        662	        702
        '20	START_DATE	        10	10	Date	1	1	                    666	        675	        715
        '21	LAST_UPDATE_DATE	10	10	Date	1	1	                    676	        685	        725
        '22	ENTRY_DATE	        10	10	Date	1	1	                    686	        695	        735
        '23	CLASS	            1	1	String	1	1	                    702	        702	        742
        '24	PROCESS_DATE	    10	10	Date	1	1	                    703	        712	        752


        With dsAB
            .addSrcField("UPRN", "System.Integer", -1)     ' OSAPR
            .addSrcField("OS_ADDRESS_TOID", "System.String", 20)
            .addSrcField("RM_UDPRN", "System.String", 16)
            .addSrcField("ORGANISATION_NAME", "System.String", 60)
            .addSrcField("DEPARTMENT_NAME", "System.String", 60)
            .addSrcField("PO_BOX_NUMBER", "System.String", 6)
            .addSrcField("BUILDING_NAME", "System.String", 50)
            .addSrcField("SUB_BUILDING_NAME", "System.String", 50)
            .addSrcField("BUILDING_NUMBER", "System.Integer", -1)
            .addSrcField("DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("THOROUGHFARE_NAME", "System.String", 80)     ' street (used for Polygon Matching)
            .addSrcField("POST_TOWN", "System.String", 30)
            .addSrcField("DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("POSTCODE", "System.String", 10)
            .addSrcField("POSTCODE_TYPE", "System.String", 1)
            .addSrcField("X_COORDINATE", "System.Double", -1)
            .addSrcField("Y_COORDINATE", "System.Double", -1)
            .addSrcField("RPC", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            ' The table's date columns are declared as System.Date with width -1. Of the four,
            ' only LAST_UPDATE_DATE is later mapped, to ChangeDate.
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)
            .addSrcField("CLASS", "System.String", 1)
            .addSrcField("PROCESS_DATE", "System.Date", -1)


            ' The street schemas fill OSAPR through Str(#USRN) or Str(USRN), whereas the
            ' AddressBase layouts hand it a raw integer column. The same target therefore receives
            ' text or a number depending on the schema chosen.
            .addMatchField("UPRN", "OSAPR")            ' if you want a string, force it in the SQL
            .addMatchField("ORGANISATION_NAME", "Organisation")
            .addMatchField("DEPARTMENT_NAME", "Department")
            .addMatchField("PO_BOX_NUMBER", "POBoxNum")
            .addMatchField("BUILDING_NAME", "BuildingName")
            .addMatchField("SUB_BUILDING_NAME", "SubBuilding")
            .addMatchField("BUILDING_NUMBER", "HouseNumber")
            ' This layout has no county column, so CountyName stays unmapped. OS_ADDRESS_TOID,
            ' RM_UDPRN, POSTCODE_TYPE, CLASS and three of the dates are loaded but feed no target.
            .addMatchField("THOROUGHFARE_NAME", "Street")
            .addMatchField("DEPENDENT_THOROUGHFARE_NAME", "DependentThoroughfare")
            .addMatchField("POST_TOWN", "PostTown")
            .addMatchField("DEPENDENT_LOCALITY", "DependentLocality")
            .addMatchField("DOUBLE_DEPENDENT_LOCALITY", "DoubleDependentLocality")
            .addMatchField("POSTCODE", "PostCode")
            .addMatchField("X_COORDINATE", "Easting")
            .addMatchField("Y_COORDINATE", "Northing")
            .addMatchField("RPC", "AddressPO")
            .addMatchField("CHANGE_TYPE", "ChangeType")
            .addMatchField("LAST_UPDATE_DATE", "ChangeDate")

        End With

        Return dsAB
    End Function

    ''' <summary>
    ''' Handles record type 0 of AddressBase Plus, using the full 72-column list. It maps through
    ''' the structured PAON/SAON columns, STREET_DESCRIPTION, TOWN_NAME and ADMINISTRATIVE_AREA. It
    ''' sets no row filter, and it leaves Department, POBoxNum, DependentThoroughfare and both
    ''' dependent-locality targets unmapped.
    ''' </summary>
    Public Function loadABPl_NLPG() As DataSchema
        Dim dsABP_NLPG As DataSchema

        ' 72 equals the number of addSrcField calls below. The list matches loadABPl_RM's line for
        ' line except at POSTAL_ADDRESS, so keeping the two aligned means editing both.
        dsABP_NLPG = New DataSchema(72, "YYYY-MM-DD", 10)

        With dsABP_NLPG
            .addSrcField("UPRN", "System.Integer", -1)
            .addSrcField("RM_UDPRN", "System.String", 20)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("STATE", "System.Integer", -1)
            .addSrcField("STATE_DATE", "System.Date", -1)
            .addSrcField("CLASS", "System.String", 6)
            .addSrcField("PARENT_UPRN", "System.Integer", -1)
            .addSrcField("X_COORDINATE", "System.Double", -1)
            .addSrcField("Y_COORDINATE", "System.Double", -1)
            .addSrcField("RPC", "System.Integer", -1)
            .addSrcField("LOCAL_CUSTODIAN_CODE", "System.Integer", -1)
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)
            .addSrcField("ORGANISATION_NAME", "System.String", 60)
            .addSrcField("ORGANISATION", "System.String", 100)
            .addSrcField("DEPARTMENT_NAME", "System.String", 60)
            .addSrcField("SCOTTISH_DEPARTMENT_NAME", "System.String", 60)
            .addSrcField("BUILDING_NAME", "System.String", 50)
            .addSrcField("SUB_BUILDING_NAME", "System.String", 50)
            .addSrcField("SAON_START_NUMBER", "System.Integer", -1)
            .addSrcField("SAON_START_SUFFIX", "System.String", 2)
            .addSrcField("SAON_END_NUMBER", "System.Integer", -1)
            .addSrcField("SAON_END_SUFFIX", "System.String", 2)
            .addSrcField("SAON_TEXT", "System.String", 90)
            .addSrcField("ALT_LANGUAGE_SAO_TEXT", "System.String", 90)
            .addSrcField("PAON_START_NUMBER", "System.Integer", -1)
            .addSrcField("PAON_START_SUFFIX", "System.String", 2)
            .addSrcField("PAON_END_NUMBER", "System.Integer", -1)
            .addSrcField("PAON_END_SUFFIX", "System.String", 2)
            .addSrcField("PAON_TEXT", "System.String", 90)
            .addSrcField("ALT_LANGUAGE_PAO_TEXT", "System.String", 90)
            .addSrcField("USRN", "System.Integer", -1)
            .addSrcField("USRN_MATCH_INDICATOR", "System.String", 1)
            .addSrcField("AREA_NAME", "System.String", 35)
            .addSrcField("LEVEL", "System.String", 30)
            .addSrcField("OFFICIAL_FLAG", "System.String", 1)
            .addSrcField("OS_ADDRESS_TOID", "System.String", 20)
            .addSrcField("OS_ADDRESS_TOID_VERSION", "System.Integer", -1)
            .addSrcField("OS_ROADLINK_TOID", "System.String", 20)
            .addSrcField("OS_ROADLINK_TOID_VERSION", "System.Integer", -1)
            .addSrcField("OS_TOPO_TOID", "System.String", 20)
            .addSrcField("OS_TOPO_TOID_VERSION", "System.Integer", -1)
            .addSrcField("VOA_CT_RECORD", "System.String", 10)
            .addSrcField("VOA_NDR_RECORD", "System.String", 10)
            .addSrcField("STREET_DESCRIPTION", "System.String", 100)
            .addSrcField("ALT_LANGUAGE_STREET_DESCRIPTION", "System.String", 100)
            .addSrcField("DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("WELSH_DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("WELSH_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("LOCALITY_NAME", "System.String", 35)
            .addSrcField("WELSH_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("WELSH_DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("TOWN_NAME", "System.String", 30)
            .addSrcField("ADMINISTRATIVE_AREA", "System.String", 30)
            .addSrcField("POST_TOWN", "System.String", 35)
            .addSrcField("POSTCODE", "System.String", 10)
            .addSrcField("POSTCODE_LOCATOR", "System.String", 8)
            .addSrcField("POSTCODE_TYPE", "System.String", 1)
            ' This column is POSTAL_ADDRESS. The RM layout has POSTAL_ADDRESS_TYPE in the same
            ' position and filters on it.
            .addSrcField("POSTAL_ADDRESS", "System.String", 1)
            .addSrcField("PO_BOX_NUMBER", "System.String", 6)
            .addSrcField("WARD_CODE", "System.String", 10)
            .addSrcField("PARISH_CODE", "System.String", 10)
            .addSrcField("PROCESS_DATE", "System.Date", -1)
            .addSrcField("MULTI_OCC_COUNT", "System.Integer", -1)
            .addSrcField("VOA_NDR_P_DESC_CODE", "System.String", 5)
            .addSrcField("VOA_NDR_P_SCAT_CODE", "System.String", 4)
            .addSrcField("ALT_LANGUAGE", "System.String", 3)

            .addMatchField("UPRN", "OSAPR")
            ' Organisation comes from the 100-character ORGANISATION column, not from
            ' ORGANISATION_NAME, which the RM layout uses instead.
            .addMatchField("ORGANISATION", "Organisation")
            .addMatchField("PAON_TEXT", "BuildingName")
            ' Composes SubBuilding from the SAON columns. The VB concatenation around "-" only
            ' splices a quoted dash literal into the SQL text, the same result the RM layout
            ' writes as ""-"". Traced: start number 12, start suffix A, end number 14, end suffix
            ' Null and text Rear give 12A-14 Rear. With only SAON_TEXT Rear set, the space branch
            ' yields Null and the result is Rear, because & treats Null as empty.
            .addMatchField("SAON_START_NUMBER & SAON_START_SUFFIX & IIf(SAON_END_NUMBER Is Not Null, """ & "-" & """ & SAON_END_NUMBER & SAON_END_SUFFIX, Null) & IIf(SAON_TEXT Is Not Null,IIf(SAON_START_NUMBER Is Not Null,"" "", Null) & SAON_TEXT,Null)", "SubBuilding")
            ' Joins the PAON start number and suffix with a dash, end number and end suffix, but
            ' only when PAON_END_NUMBER is present. For example, 10, Null, 12, Null gives 10-12,
            ' and 5, B with no end number gives 5B. Named buildings come from PAON_TEXT on the
            ' line above, so the number and the name of the same object land in separate targets.
            .addMatchField("PAON_START_NUMBER & PAON_START_SUFFIX & IIf(PAON_END_NUMBER Is Not Null, """ & "-" & """ & PAON_END_NUMBER & PAON_END_SUFFIX, Null)", "HouseNumber")
            ' STREET_DESCRIPTION, TOWN_NAME and ADMINISTRATIVE_AREA supply Street, PostTown and
            ' CountyName. The RM layout uses THOROUGHFARE_NAME and POST_TOWN for the first two and
            ' maps no county.
            .addMatchField("STREET_DESCRIPTION", "Street")
            .addMatchField("TOWN_NAME", "PostTown")
            .addMatchField("ADMINISTRATIVE_AREA", "CountyName")
            .addMatchField("POSTCODE", "PostCode")
            .addMatchField("X_COORDINATE", "Easting")
            .addMatchField("Y_COORDINATE", "Northing")
            ' The key, coordinates, RPC, CHANGE_TYPE and LAST_UPDATE_DATE are mapped exactly as in
            ' the RM layout. The two record types differ only in how the address parts are derived
            ' and in the row filter.
            .addMatchField("RPC", "AddressPO")
            .addMatchField("CHANGE_TYPE", "ChangeType")
            .addMatchField("LAST_UPDATE_DATE", "ChangeDate")
        End With

        Return dsABP_NLPG
    End Function

    ''' <summary>
    ''' Handles record type 1 of AddressBase Plus. It uses the same 72 columns as loadABPl_NLPG,
    ''' with POSTAL_ADDRESS_TYPE in place of POSTAL_ADDRESS. Address parts come from the
    ''' BUILDING_NAME, SUB_BUILDING_NAME, THOROUGHFARE_NAME and locality columns, falling back to
    ''' the PAON/SAON columns where a name is Null.
    ''' </summary>
    Public Function loadABPl_RM() As DataSchema
        Dim dsABP_RM As DataSchema

        dsABP_RM = New DataSchema(72, "YYYY-MM-DD", 10)

        ' Doubled quotes inside the VB literal become single quote marks, so the filter text reads
        ' POSTAL_ADDRESS_TYPE IN ("S","M"). Any other code fails the IN test.
        dsABP_RM.setFilter("POSTAL_ADDRESS_TYPE IN (""S"",""M"")")

        With dsABP_RM
            .addSrcField("UPRN", "System.Integer", -1)
            .addSrcField("RM_UDPRN", "System.String", 20)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("STATE", "System.Integer", -1)
            .addSrcField("STATE_DATE", "System.Date", -1)
            .addSrcField("CLASS", "System.String", 6)
            .addSrcField("PARENT_UPRN", "System.Integer", -1)
            .addSrcField("X_COORDINATE", "System.Double", -1)
            .addSrcField("Y_COORDINATE", "System.Double", -1)
            .addSrcField("RPC", "System.Integer", -1)
            .addSrcField("LOCAL_CUSTODIAN_CODE", "System.Integer", -1)
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)
            .addSrcField("ORGANISATION_NAME", "System.String", 60)
            .addSrcField("ORGANISATION", "System.String", 100)
            .addSrcField("DEPARTMENT_NAME", "System.String", 60)
            .addSrcField("SCOTTISH_DEPARTMENT_NAME", "System.String", 60)
            .addSrcField("BUILDING_NAME", "System.String", 50)
            .addSrcField("SUB_BUILDING_NAME", "System.String", 50)
            .addSrcField("SAON_START_NUMBER", "System.Integer", -1)
            .addSrcField("SAON_START_SUFFIX", "System.String", 2)
            .addSrcField("SAON_END_NUMBER", "System.Integer", -1)
            .addSrcField("SAON_END_SUFFIX", "System.String", 2)
            .addSrcField("SAON_TEXT", "System.String", 90)
            .addSrcField("ALT_LANGUAGE_SAO_TEXT", "System.String", 90)
            .addSrcField("PAON_START_NUMBER", "System.Integer", -1)
            .addSrcField("PAON_START_SUFFIX", "System.String", 2)
            .addSrcField("PAON_END_NUMBER", "System.Integer", -1)
            .addSrcField("PAON_END_SUFFIX", "System.String", 2)
            .addSrcField("PAON_TEXT", "System.String", 90)
            .addSrcField("ALT_LANGUAGE_PAO_TEXT", "System.String", 90)
            .addSrcField("USRN", "System.Integer", -1)
            .addSrcField("USRN_MATCH_INDICATOR", "System.String", 1)
            .addSrcField("AREA_NAME", "System.String", 35)
            .addSrcField("LEVEL", "System.String", 30)
            .addSrcField("OFFICIAL_FLAG", "System.String", 1)
            .addSrcField("OS_ADDRESS_TOID", "System.String", 20)
            .addSrcField("OS_ADDRESS_TOID_VERSION", "System.Integer", -1)
            .addSrcField("OS_ROADLINK_TOID", "System.String", 20)
            .addSrcField("OS_ROADLINK_TOID_VERSION", "System.Integer", -1)
            .addSrcField("OS_TOPO_TOID", "System.String", 20)
            .addSrcField("OS_TOPO_TOID_VERSION", "System.Integer", -1)
            .addSrcField("VOA_CT_RECORD", "System.String", 10)
            .addSrcField("VOA_NDR_RECORD", "System.String", 10)
            .addSrcField("STREET_DESCRIPTION", "System.String", 100)
            .addSrcField("ALT_LANGUAGE_STREET_DESCRIPTION", "System.String", 100)
            .addSrcField("DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("WELSH_DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("WELSH_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("LOCALITY_NAME", "System.String", 35)
            .addSrcField("WELSH_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("WELSH_DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("TOWN_NAME", "System.String", 30)
            .addSrcField("ADMINISTRATIVE_AREA", "System.String", 30)
            .addSrcField("POST_TOWN", "System.String", 35)
            .addSrcField("POSTCODE", "System.String", 10)
            .addSrcField("POSTCODE_LOCATOR", "System.String", 8)
            .addSrcField("POSTCODE_TYPE", "System.String", 1)
            .addSrcField("POSTAL_ADDRESS_TYPE", "System.String", 1)
            .addSrcField("PO_BOX_NUMBER", "System.String", 6)
            .addSrcField("WARD_CODE", "System.String", 10)
            .addSrcField("PARISH_CODE", "System.String", 10)
            .addSrcField("PROCESS_DATE", "System.Date", -1)
            .addSrcField("MULTI_OCC_COUNT", "System.Integer", -1)
            .addSrcField("VOA_NDR_P_DESC_CODE", "System.String", 5)
            .addSrcField("VOA_NDR_P_SCAT_CODE", "System.String", 4)
            .addSrcField("ALT_LANGUAGE", "System.String", 3)

            .addMatchField("UPRN", "OSAPR")
            .addMatchField("ORGANISATION_NAME", "Organisation")
            .addMatchField("DEPARTMENT_NAME", "Department")
            .addMatchField("PO_BOX_NUMBER", "POBoxNum")
            ' BuildingName falls back to PAON_TEXT whenever BUILDING_NAME is Null. A row with
            ' BUILDING_NAME Null and PAON_TEXT Mill House yields Mill House; a row with both set
            ' keeps BUILDING_NAME.
            .addMatchField("IIf(BUILDING_NAME Is Not Null,BUILDING_NAME,PAON_TEXT)", "BuildingName")
            ' SubBuilding prefers SUB_BUILDING_NAME and otherwise builds the same SAON composition
            ' as the NLPG layout. With SUB_BUILDING_NAME Null, SAON_START_NUMBER 3, no suffix, no
            ' end number and SAON_TEXT Null, the result is 3.
            .addMatchField("IIf(SUB_BUILDING_NAME Is Not Null,SUB_BUILDING_NAME,SAON_START_NUMBER & SAON_START_SUFFIX & IIf(SAON_END_NUMBER Is Not Null, ""-"" & SAON_END_NUMBER & SAON_END_SUFFIX, Null) & IIf(SAON_TEXT Is Not Null,IIf(SAON_START_NUMBER Is Not Null,"" "", Null) & SAON_TEXT,Null))", "SubBuilding")
            ' Has the same effect as the NLPG HouseNumber expression. Here the dash is written
            ' directly as ""-"" inside one literal instead of being spliced in by VB
            ' concatenation.
            .addMatchField("PAON_START_NUMBER & PAON_START_SUFFIX & IIf(PAON_END_NUMBER Is Not Null, ""-"" & PAON_END_NUMBER & PAON_END_SUFFIX, Null)", "HouseNumber")
            ' Street, PostTown and the locality targets come from the THOROUGHFARE_NAME, POST_TOWN
            ' and DEPENDENT_LOCALITY family, and CountyName is not mapped.
            .addMatchField("THOROUGHFARE_NAME", "Street")
            .addMatchField("DEPENDENT_THOROUGHFARE_NAME", "DependentThoroughfare")
            .addMatchField("POST_TOWN", "PostTown")
            .addMatchField("DEPENDENT_LOCALITY", "DependentLocality")
            .addMatchField("DOUBLE_DEPENDENT_LOCALITY", "DoubleDependentLocality")
            .addMatchField("POSTCODE", "PostCode")
            .addMatchField("X_COORDINATE", "Easting")
            .addMatchField("Y_COORDINATE", "Northing")
            .addMatchField("RPC", "AddressPO")
            .addMatchField("CHANGE_TYPE", "ChangeType")
            .addMatchField("LAST_UPDATE_DATE", "ChangeDate")
        End With

        Return dsABP_RM
    End Function

    ''' <summary>
    ''' Builds the joined Premium address schema. It declares no source columns and maps each target
    ''' from one numbered record type, with the first argument of addMatchField naming the record
    ''' (21, 24, 15 or 31). addLinkField describes how the tmpInput tables for those records join.
    ''' The column layouts of those records are the ones getSchema returns for RecType 11, 15, 21,
    ''' 24 and 31.
    ''' </summary>
    Public Function loadABPr_Full() As DataSchema
        Dim dsABP As DataSchema

        dsABP = New DataSchema(13, "YYYY-MM-DD", 10)
        With dsABP
            .addMatchField(21, "UPRN", "OSAPR")
            .addMatchField(31, "ORGANISATION", "Organisation")
            ' Composes SubBuilding from record 24's SAON columns, which are written with a #
            ' prefix. The dash test is on #SAON_END_NUMBER & #SAON_END_SUFFIX, which under SQL &
            ' is Null only when both parts are Null, so a dash appears when either end part is
            ' present. Traced: start 7, suffix Null, end 9, end suffix A and text Flat give 7-9A
            ' Flat.
            .addMatchField(24, "#SAON_START_NUMBER & #SAON_START_SUFFIX & IIF(#SAON_END_NUMBER & #SAON_END_SUFFIX Is Not Null,""" & "-" & """ & #SAON_END_NUMBER & #SAON_END_SUFFIX, Null) & IIF(#SAON_TEXT Is Not Null,IIF(#SAON_START_NUMBER Is Not Null,"" "", Null) & #SAON_TEXT,Null)", "SubBuilding")
            ' HouseNumber applies the same either-part dash rule to the PAON end columns. Start
            ' 10, suffix Null, end 12 and end suffix Null give 10-12.
            .addMatchField(24, "#PAON_START_NUMBER & #PAON_START_SUFFIX & IIF(#PAON_END_NUMBER & #PAON_END_SUFFIX Is Not Null,""" & "-" & """ & #PAON_END_NUMBER & #PAON_END_SUFFIX, Null)", "HouseNumber")
            .addMatchField(24, "PAON_TEXT", "BuildingName")
            ' Street and the locality, town and area names come from record 15, which the links
            ' below reach from record 24 through record 11 by USRN.
            .addMatchField(15, "STREET_DESCRIPTION", "Street")
            .addMatchField(15, "LOCALITY_NAME", "DependentLocality")
            .addMatchField(15, "TOWN_NAME", "PostTown")
            .addMatchField(15, "ADMINISTRATIVE_AREA", "CountyName")
            ' PostCode uses the eight-character POSTCODE_LOCATOR of record 21, because the record
            ' 24 layout has no postcode column.
            .addMatchField(21, "POSTCODE_LOCATOR", "PostCode")
            .addMatchField(21, "X_COORDINATE", "Easting")
            .addMatchField(21, "Y_COORDINATE", "Northing")
            ' AddressPO takes LOGICAL_STATUS from record 24, whereas the single-record AddressBase
            ' layouts feed it from RPC.
            .addMatchField(24, "LOGICAL_STATUS", "AddressPO")
            .addMatchField(24, "CHANGE_TYPE", "ChangeType")
            .addMatchField(24, "LAST_UPDATE_DATE", "ChangeDate")
            ' Joins start at record 21 and run 21 to 24 on UPRN, 24 to 11 on USRN, and 11 to 15 on
            ' USRN. Every record type named in a match entry above appears in this chain.
            .addLinkField("tmpInput21", "UPRN", "tmpInput24", "UPRN", "INNER")
            ' Record 31 is linked with LEFT rather than INNER. In SQL terms, a record 21 row with
            ' no organisation row is kept and its Organisation is Null, while the INNER links drop
            ' rows that lack a partner.
            .addLinkField("tmpInput21", "UPRN", "tmpInput31", "UPRN", "LEFT")
            .addLinkField("tmpInput24", "USRN", "tmpInput11", "USRN", "INNER")
            .addLinkField("tmpInput11", "USRN", "tmpInput15", "USRN", "INNER")
        End With
        Return dsABP
    End Function

    ''' <summary>
    ''' Builds the street-only Premium schema. Record 11 supplies the USRN key, start and end
    ''' coordinates, STATE and LAST_UPDATE_DATE. Record 15 supplies the descriptive names and
    ''' CHANGE_TYPE, and one USRN link joins the two. The targets Start_Easting to End_Northing
    ''' appear only in street schemas.
    ''' </summary>
    Public Function loadABPr_Street() As DataSchema
        Dim dsABPSt As DataSchema
        dsABPSt = New DataSchema(9, "YYYY-MM-DD", 10)
        With dsABPSt
            ' Str converts the integer USRN to text for OSAPR, the key target that the address
            ' schemas fill with UPRN.
            .addMatchField(11, "Str(#USRN)", "OSAPR")
            .addMatchField(15, "STREET_DESCRIPTION", "Street")
            .addMatchField(15, "LOCALITY_NAME", "DependentLocality")
            .addMatchField(15, "TOWN_NAME", "PostTown")
            .addMatchField(15, "ADMINISTRATIVE_AREA", "CountyName")
            .addMatchField(11, "STREET_START_X", "Start_Easting")
            .addMatchField(11, "STREET_START_Y", "Start_Northing")
            .addMatchField(11, "STREET_END_X", "End_Easting")
            .addMatchField(11, "STREET_END_Y", "End_Northing")
            .addMatchField(11, "STATE", "AddressPO")
            ' ChangeType is read from record 15 but ChangeDate from record 11, so the two values
            ' are not taken from the same row.
            .addMatchField(15, "CHANGE_TYPE", "ChangeType")
            .addMatchField(11, "LAST_UPDATE_DATE", "ChangeDate")

            .addLinkField("tmpInput11", "USRN", "tmpInput15", "USRN", "INNER")
        End With

        Return dsABPSt
    End Function

    ''' <summary>
    ''' Declares the 20-column layout of Premium record 11 with no match or link entries. The
    ''' targets built from these columns are declared in loadABPr_Full and loadABPr_Street, which
    ''' name record 11 explicitly.
    ''' </summary>
    Public Function loadABPr_11() As DataSchema
        Dim dsABP As DataSchema
        dsABP = New DataSchema(20, "YYYY-MM-DD", 10)
        With dsABP
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)
            .addSrcField("USRN", "System.Integer", -1)
            .addSrcField("RECORD_TYPE", "System.String", 1)
            .addSrcField("SWA_ORG_REF_NAMING", "System.Integer", -1)
            .addSrcField("STATE", "System.Integer", -1)
            .addSrcField("STATE_DATE", "System.Date", -1)
            .addSrcField("STREET_SURFACE", "System.Integer", -1)
            .addSrcField("STREET_CLASSIFICATION", "System.Integer", -1)
            .addSrcField("VERSION", "System.Integer", -1)
            .addSrcField("STREET_START_DATE", "System.Date", -1)
            .addSrcField("STREET_END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("RECORD_ENTRY_DATE", "System.Date", -1)
            .addSrcField("STREET_START_X", "System.Double", -1)
            .addSrcField("STREET_START_Y", "System.Double", -1)
            .addSrcField("STREET_END_X", "System.Double", -1)
            .addSrcField("STREET_END_Y", "System.Double", -1)
            .addSrcField("STREET_TOLERANCE", "System.Integer", -1)

        End With

        Return dsABP

    End Function

    ''' <summary>
    ''' Declares the nine-column layout of Premium record 15 with no match entries. Its
    ''' STREET_DESCRIPTION, LOCALITY_NAME, TOWN_NAME, ADMINISTRATIVE_AREA and CHANGE_TYPE columns
    ''' are mapped by the joined schemas instead.
    ''' </summary>
    Public Function loadABPr_15() As DataSchema
        Dim dsABP As DataSchema

        dsABP = New DataSchema(9, "YYYY-MM-DD", 10)
        With dsABP
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)
            .addSrcField("USRN", "System.Integer", -1)
            .addSrcField("STREET_DESCRIPTION", "System.String", 100)
            .addSrcField("LOCALITY_NAME", "System.String", 35)
            .addSrcField("TOWN_NAME", "System.String", 30)
            .addSrcField("ADMINISTRATIVE_AREA", "System.String", 30)
            .addSrcField("LANGUAGE", "System.String", 3)
        End With

        Return dsABP
    End Function


    ''' <summary>
    ''' Declares the 19-column layout of Premium record 21. It maps only the UPRN key, both
    ''' coordinates and POSTCODE_LOCATOR; the remaining 15 columns feed no target.
    ''' </summary>
    Public Function loadABPr_21() As DataSchema
        Dim dsABP As DataSchema

        dsABP = New DataSchema(19, "YYYY-MM-DD", 10)
        With dsABP
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)
            .addSrcField("UPRN", "System.Integer", -1)
            .addSrcField("LOGICAL_STATUS", "System.Integer", -1)
            .addSrcField("BLPU_STATE", "System.Integer", -1)
            .addSrcField("BLPU_STATE_DATE", "System.Date", -1)
            .addSrcField("PARENT_UPRN", "System.Integer", -1)
            .addSrcField("X_COORDINATE", "System.Double", -1)
            .addSrcField("Y_COORDINATE", "System.Double", -1)
            .addSrcField("RPC", "System.Integer", -1)
            .addSrcField("LOCAL_CUSTODIAN_CODE", "System.Integer", -1)
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)
            .addSrcField("POSTAL_ADDRESS", "System.String", 1)
            .addSrcField("POSTCODE_LOCATOR", "System.String", 8)
            .addSrcField("MULTI_OCC_COUNT", "System.Integer", -1)

            .addMatchField("UPRN", "OSAPR")
            .addMatchField("X_COORDINATE", "Easting")
            .addMatchField("Y_COORDINATE", "Northing")
            .addMatchField("POSTCODE_LOCATOR", "PostCode")
        End With

        Return dsABP

    End Function

    ''' <summary>
    ''' Declares the 26-column layout of Premium record 24. Each SAON and PAON part is registered
    ''' separately, so several source columns share one target instead of being composed into one
    ''' value as loadABPr_Full does.
    ''' </summary>
    Public Function loadABPr_24() As DataSchema    ' field positions are one less than in example source
        Dim dsABP As DataSchema

        dsABP = New DataSchema(18, "YYYY-MM-DD", 10)

        With dsABP
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)
            .addSrcField("UPRN", "System.Integer", -1)
            .addSrcField("LPI_KEY", "System.String", 14)
            .addSrcField("LANGUAGE", "System.String", 3)
            .addSrcField("LOGICAL_STATUS", "System.Integer", -1)
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)
            .addSrcField("SAON_START_NUMBER", "System.Integer", -1)
            .addSrcField("SAON_START_SUFFIX", "System.String", 2)
            .addSrcField("SAON_END_NUMBER", "System.Integer", -1)
            .addSrcField("SAON_END_SUFFIX", "System.String", 2)
            .addSrcField("SAON_TEXT", "System.String", 90)
            .addSrcField("PAON_START_NUMBER", "System.Integer", -1)
            .addSrcField("PAON_START_SUFFIX", "System.String", 2)
            .addSrcField("PAON_END_NUMBER", "System.Integer", -1)
            .addSrcField("PAON_END_SUFFIX", "System.String", 2)
            .addSrcField("PAON_TEXT", "System.String", 90)
            .addSrcField("USRN", "System.Integer", -1)
            .addSrcField("USRN_MATCH_INDICATOR", "System.String", 1)
            .addSrcField("AREA_NAME", "System.String", 35)
            .addSrcField("LEVEL", "System.String", 30)
            .addSrcField("OFFICIAL_FLAG", "System.String", 1)

            .addMatchField("UPRN", "OSAPR")
            ' Five SAON columns map to SubBuilding, and below them five PAON columns map to
            ' BuildingName. How repeated targets combine is left to DataSchema. The PAON numbers
            ' go to BuildingName here, whereas the joined schema sends them to HouseNumber.
            .addMatchField("SAON_START_NUMBER", "SubBuilding")
            .addMatchField("SAON_START_SUFFIX", "SubBuilding")
            .addMatchField("SAON_END_NUMBER", "SubBuilding")
            .addMatchField("SAON_END_SUFFIX", "SubBuilding")
            .addMatchField("SAON_TEXT", "SubBuilding")
            .addMatchField("PAON_START_NUMBER", "BuildingName")
            .addMatchField("PAON_START_SUFFIX", "BuildingName")
            .addMatchField("PAON_END_NUMBER", "BuildingName")
            .addMatchField("PAON_END_SUFFIX", "BuildingName")
            .addMatchField("PAON_TEXT", "BuildingName")
            ' The numeric USRN is mapped to Street. The street name itself lives in record 15, and
            ' only the joined schema reaches it.
            .addMatchField("USRN", "Street")
            .addMatchField("LAST_UPDATE_DATE", "ChangeDate")
        End With

        Return dsABP

    End Function

    ''' <summary>
    ''' Declares the 29-column layout of Premium record 28, mapped much as loadAB maps its own
    ''' columns. It has no coordinate columns, so Easting, Northing and AddressPO stay unmapped, and
    ''' its CHANGE_TYPE column is loaded but not mapped to ChangeType.
    ''' </summary>
    Public Function loadABPr_28() As DataSchema
        Dim dsABP As DataSchema

        dsABP = New DataSchema(28, "YYYY-MM-DD", 10)
        With dsABP
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)
            .addSrcField("UPRN", "System.Integer", -1)
            .addSrcField("PARENT_ADDRESSABLE_UPRN", "System.Integer", -1)
            .addSrcField("RM_UDPRN", "System.String", 16)
            .addSrcField("ORGANISATION_NAME", "System.String", 60)
            .addSrcField("DEPARTMENT_NAME", "System.String", 60)
            .addSrcField("SUB_BUILDING_NAME", "System.String", 50)
            .addSrcField("BUILDING_NAME", "System.String", 50)
            .addSrcField("BUILDING_NUMBER", "System.Integer", -1)
            .addSrcField("DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("POST_TOWN", "System.String", 30)
            .addSrcField("POSTCODE", "System.String", 10)
            .addSrcField("POSTCODE_TYPE", "System.String", 1)
            .addSrcField("WELSH_DEPENDENT_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("WELSH_THOROUGHFARE_NAME", "System.String", 80)
            .addSrcField("WELSH_DOUBLE_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("WELSH_DEPENDENT_LOCALITY", "System.String", 35)
            .addSrcField("WELSH_POST_TOWN", "System.String", 30)
            .addSrcField("PO_BOX_NUMBER", "System.String", 6)
            .addSrcField("PROCESS_DATE", "System.Date", -1)
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)

            .addMatchField("UPRN", "OSAPR")
            .addMatchField("ORGANISATION_NAME", "Organisation")
            .addMatchField("DEPARTMENT_NAME", "Department")
            .addMatchField("PO_BOX_NUMBER", "POBoxNum")
            .addMatchField("BUILDING_NAME", "BuildingName")
            .addMatchField("SUB_BUILDING_NAME", "SubBuilding")
            .addMatchField("BUILDING_NUMBER", "HouseNumber")
            .addMatchField("THOROUGHFARE_NAME", "Street")
            .addMatchField("DEPENDENT_THOROUGHFARE_NAME", "DependentThoroughfare")
            .addMatchField("POST_TOWN", "PostTown")
            .addMatchField("DEPENDENT_LOCALITY", "DependentLocality")
            .addMatchField("DOUBLE_DEPENDENT_LOCALITY", "DoubleDependentLocality")
            .addMatchField("POSTCODE", "PostCode")
            .addMatchField("LAST_UPDATE_DATE", "ChangeDate")
        End With

        Return dsABP
    End Function

    ''' <summary>
    ''' Declares the 11-column layout of Premium record 31 and maps only UPRN and ORGANISATION. The
    ''' joined schema reads the same ORGANISATION column through its LEFT link from record 21.
    ''' </summary>
    Public Function loadABPr_31() As DataSchema
        Dim dsABP As DataSchema

        dsABP = New DataSchema(11, "YYYY-MM-DD", 10)
        With dsABP
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)
            .addSrcField("CHANGE_TYPE", "System.String", 1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)
            .addSrcField("UPRN", "System.Integer", -1)
            .addSrcField("ORG_KEY", "System.String", 14)
            .addSrcField("ORGANISATION", "System.String", 100)
            .addSrcField("LEGAL_NAME", "System.String", 60)
            .addSrcField("START_DATE", "System.Date", -1)
            .addSrcField("END_DATE", "System.Date", -1)
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)

            .addMatchField("UPRN", "OSAPR")
            .addMatchField("ORGANISATION", "Organisation")
        End With

        Return dsABP
    End Function

    ''' <summary>
    ''' Builds the joined NLPG 6.3 address schema, with targets drawn from records 21, 24 and 11
    ''' linked by UPRN and USRN. Record 24 holds each addressable object as one fixed-layout string,
    ''' SAON or PAON, so SubBuilding, HouseNumber and BuildingName are cut out of those strings by
    ''' position. No Organisation is mapped in this version.
    ''' </summary>
    Public Function loadDTF63_Full() As DataSchema
        Dim dsDTF As DataSchema

        ' The date pattern has no separators, as in every NLPG 6.3 layout here.
        dsDTF = New DataSchema(11, "YYYYMMDD", 10)
        With dsDTF
            .addMatchField(21, "UPRN", "OSAPR")
            ' Reads SAON by position: 1 to 4 start number, 5 start suffix, 6 to 9 end number, 10
            ' end suffix, 11 onward text. A Null or blank SAON gives Null. Traced: 12 padded in 1
            ' to 4, A at 5, 14 padded in 6 to 9, blank at 10 and Rear from 11 give 12 and A, then
            ' -14, then a space and Rear, so 12A-14 Rear. CInt drops the padding spaces.
            .addMatchField(24, "IIf(#SAON Is Null,Null,IIf(Trim(#SAON) = """",Null,IIf(Trim(Mid(#SAON,1,5))=""""" & ",Null,CInt(Mid(#SAON,1,4))) & Trim(Mid(#SAON,5,1)) & IIf(Trim(Mid(#SAON,6,5))=""""" & ",Null,""" & "-" & """ & CInt(Mid(#SAON,6,4)) & Trim(Mid(#SAON,10,1))) & IIf(Trim(Mid(#SAON,11,90)) =""""" & ",Null,"" "" & Trim(Mid(#SAON,11,90)))))", "SubBuilding")
            ' Reads PAON with the same positions, testing 1 to 4 for the start number and 6 to 9
            ' for the end. Traced: 10 padded in 1 to 4, blank at 5, 12 padded in 6 to 9 and blank
            ' at 10 give 10-12. Blank positions 1 to 4 give Null, leaving the name to
            ' BuildingName.
            .addMatchField(24, "IIf(Trim(Mid(#PAON,1,4))=""""" & ",Null,CInt(Mid(#PAON,1,4)) & Trim(Mid(#PAON,5,1)) & IIf(Trim(Mid(#PAON,6,4))=""""" & ",Null,""" & "-" & """ & CInt(Mid(#PAON,6,4)) & Trim(Mid(#PAON,10,1))))", "HouseNumber")
            ' BuildingName is the trimmed text from position 11, up to 90 characters, or Null when
            ' that text is blank. A PAON holding only a number therefore fills HouseNumber alone.
            .addMatchField(24, "IIf(Trim(Mid(#PAON,11,90))=""""" & ",Null,Trim(Mid(#PAON,11,90)))", "BuildingName")
            ' Street names come from record 11, whose 6.3 layout carries STREET_DESCRIPTOR,
            ' LOCALITY_NAME, TOWN_NAME and COUNTY_NAME directly; no record 15 is involved.
            .addMatchField(11, "STREET_DESCRIPTOR", "Street")
            .addMatchField(11, "LOCALITY_NAME", "DependentLocality")
            .addMatchField(11, "TOWN_NAME", "PostTown")
            .addMatchField(11, "COUNTY_NAME", "CountyName")
            ' PostCode is read from record 24's POSTCODE, whereas the Premium joined schema reads
            ' POSTCODE_LOCATOR from record 21.
            .addMatchField(24, "POSTCODE", "PostCode")
            .addMatchField(21, "X_COORDINATE", "Easting")
            .addMatchField(21, "Y_COORDINATE", "Northing")
            .addMatchField(24, "LOGICAL_STATUS", "AddressPO")
            .addMatchField(24, "CHANGE_TYPE", "ChangeType")
            .addMatchField(24, "LAST_UPDATE_DATE", "ChangeDate")

            ' Two INNER links, 21 to 24 on UPRN and 24 to 11 on USRN, cover every record type
            ' named in the match entries above.
            .addLinkField("tmpInput21", "UPRN", "tmpInput24", "UPRN", "INNER")
            .addLinkField("tmpInput24", "USRN", "tmpInput11", "USRN", "INNER")
        End With
        Return dsDTF
    End Function
    ''' <summary>
    ''' Declares the 25-column layout of NLPG 6.3 record 11, including the alias names. Unlike the
    ''' 7.3 and Premium record 11 layouts, which map nothing, it maps the street key, the names and
    ''' the start and end coordinates itself.
    ''' </summary>
    Public Function loadDTF63_11() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(25, "YYYYMMDD", 10)
        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     '1
            .addSrcField("USRN", "System.Integer", -1)   '2
            .addSrcField("CHANGE_TYPE", "System.String", 1)     '3
            .addSrcField("RECORD_TYPE", "System.String", 1)     '4
            .addSrcField("STREET_DESCRIPTOR", "System.String", 100)      '5
            .addSrcField("LOCALITY_NAME", "System.String", 35)      '6
            .addSrcField("TOWN_NAME", "System.String", 30)      '7
            .addSrcField("COUNTY_NAME", "System.String", 30)      '8
            .addSrcField("ALIAS_STREET_DESCRIPTOR", "System.String", 100)     '9
            .addSrcField("ALIAS_LOCALITY_NAME", "System.String", 35)     '10
            .addSrcField("ALIAS_TOWN_NAME", "System.String", 30)     '11
            .addSrcField("ALIAS_COUNTY_NAME", "System.String", 30)     '12
            .addSrcField("AUTHORITY_CODE", "System.Integer", -1)        '13
            .addSrcField("STREET_VERSION_NUMBER", "System.Integer", -1)      '14
            .addSrcField("STREET_ENTRY_DATE", "System.Date", -1)     '15
            .addSrcField("STREET_CLOSURE_DATE", "System.Date", -1)     '16
            .addSrcField("STREET_START_X", "System.Double", -1)       '17
            .addSrcField("STREET_START_Y", "System.Double", -1)       '18
            .addSrcField("STREET_END_X", "System.Double", -1)       '19
            .addSrcField("STREET_END_Y", "System.Double", -1)       '20
            .addSrcField("STREET_TOLERANCE", "System.Integer", -1)     '21
            .addSrcField("RELEASE_NUMBER", "System.Integer", -1)
            .addSrcField("RELEASE_DATE", "System.Date", -1)
            .addSrcField("ENTRY_DATE", "System.Date", -1)
            .addSrcField("PRO_ORDER", "System.Integer", -1)

            ' Str turns the integer USRN into text for the OSAPR key, as the street schemas do
            ' with Str(#USRN).
            .addMatchField("Str(USRN)", "OSAPR")
            .addMatchField("STREET_DESCRIPTOR", "Street")
            .addMatchField("LOCALITY_NAME", "DependentLocality")
            .addMatchField("TOWN_NAME", "PostTown")
            .addMatchField("COUNTY_NAME", "CountyName")
            .addMatchField("CHANGE_TYPE", "ChangeType")
            ' ChangeDate comes from RELEASE_DATE, because this layout has no LAST_UPDATE_DATE
            ' column.
            .addMatchField("RELEASE_DATE", "ChangeDate")
            .addMatchField("STREET_START_X", "Start_Easting")
            .addMatchField("STREET_START_Y", "Start_Northing")
            .addMatchField("STREET_END_X", "End_Easting")
            .addMatchField("STREET_END_Y", "End_Northing")

        End With
        Return dsDTF
    End Function

    ''' <summary>
    ''' Declares the 15-column layout of NLPG 6.3 record 21 and maps only UPRN and the two
    ''' coordinates.
    ''' </summary>
    Public Function loadDTF63_21() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(15, "YYYYMMDD", 10)
        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     '1
            .addSrcField("UPRN", "System.Integer", -1)   '2
            .addSrcField("CHANGE_TYPE", "System.String", 1)     '3
            .addSrcField("X_COORDINATE", "System.Double", -1)        '4
            .addSrcField("Y_COORDINATE", "System.Double", -1)        '5
            .addSrcField("LOCAL_CUSTODIAN_CODE", "System.Integer", -1)    '6
            .addSrcField("START_DATE", "System.Date", -1)     '7
            .addSrcField("END_DATE", "System.Date", -1)     '8
            .addSrcField("RELATIVE_POSITIONAL_ACCURACY", "System.Integer", -1)      '9
            .addSrcField("LOGICAL_STATUS", "System.Integer", -1)      '11
            .addSrcField("ORGANISATION_MATCH_STATUS", "System.String", 4)     '12
            .addSrcField("PARTIAL_MATCH_STATUS", "System.String", 1)     '13
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)     '14
            .addSrcField("ENTRY_DATE", "System.Date", -1)     '15
            .addSrcField("PRO_ORDER", "System.Integer", -1)     '16

            .addMatchField("UPRN", "OSAPR")
            .addMatchField("X_COORDINATE", "Easting")
            .addMatchField("Y_COORDINATE", "Northing")
        End With
        Return dsDTF
    End Function

    ''' <summary>
    ''' Declares the layout of NLPG 6.3 record 24. SAON and PAON arrive as single 100-character
    ''' strings and are mapped to SubBuilding and BuildingName unparsed, while loadDTF63_Full splits
    ''' them by position. USRN is mapped to Street as a number, and POSTTOWN and POSTCODE supply
    ''' PostTown and PostCode.
    ''' </summary>
    Public Function loadDTF63_24() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(18, "YYYYMMDD", 10)

        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     '1
            .addSrcField("UPRN", "System.Integer", -1)   '2
            .addSrcField("CHANGE_TYPE", "System.String", 1)     '3
            .addSrcField("START_DATE", "System.Date", -1)     '4
            .addSrcField("END_DATE", "System.Date", -1)     '5
            .addSrcField("POSTCODE", "System.String", 10)       '6
            .addSrcField("SAON", "System.String", 100)     '7
            .addSrcField("PAON", "System.String", 100)     '8
            .addSrcField("USRN", "System.Integer", -1)      '9
            .addSrcField("LEVEL", "System.String", 30)       '10
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)     '11
            .addSrcField("LOGICAL_STATUS", "System.Integer", -1)     '12
            .addSrcField("ORGANISATION_MATCH_STATUS", "System.String", 4)     '13
            .addSrcField("PARTIAL_MATCH_STATUS", "System.String", 1)     '14
            .addSrcField("LPI_CHECK_STATUS", "System.String", 4)     '15
            .addSrcField("ENTRY_DATE", "System.Date", -1)     '16
            .addSrcField("POSTTOWN", "System.String", 30)     '17
            .addSrcField("OFFICIAL_FLAG", "System.String", 1)     '18
            .addSrcField("PRO_ORDER", "System.Integer", -1)     '19

            .addMatchField("UPRN", "OSAPR")
            .addMatchField("POSTCODE", "PostCode")
            ' The whole padded SAON and PAON strings become the targets, numbers and text
            ' together, with none of the positional cutting the joined schema does.
            .addMatchField("SAON", "SubBuilding")
            .addMatchField("PAON", "BuildingName")
            .addMatchField("USRN", "Street")
            .addMatchField("POSTTOWN", "PostTown")
            .addMatchField("LAST_UPDATE_DATE", "ChangeDate")
        End With

        Return dsDTF

    End Function

    ''' <summary>
    ''' Builds the joined NLPG 7.3 address schema, shaped like loadABPr_Full with these differences:
    ''' Organisation comes from record 21, PostTown and PostCode come from record 24, and the dash
    ''' in SubBuilding and HouseNumber depends on the end number alone. There is no record 31 link.
    ''' </summary>
    Public Function loadDTF73_Full() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(13, "YYYY-MM-DD", 10)
        With dsDTF
            .addMatchField(21, "UPRN", "OSAPR")
            .addMatchField(21, "ORGANISATION", "Organisation")
            ' The dash is added only when #SAON_END_NUMBER is present. Start 3, suffix A, end Null
            ' and text Null give 3A; start 3, suffix Null, end 5 and end suffix Null give 3-5.
            .addMatchField(24, "#SAON_START_NUMBER & #SAON_START_SUFFIX & IIF(#SAON_END_NUMBER Is Not Null,""" & "-" & """ & #SAON_END_NUMBER & #SAON_END_SUFFIX, Null) & IIF(#SAON_TEXT Is Not Null,IIF(#SAON_START_NUMBER Is Not Null,"" "", Null) & #SAON_TEXT,Null)", "SubBuilding")
            .addMatchField(24, "#PAON_START_NUMBER & #PAON_START_SUFFIX & IIF(#PAON_END_NUMBER Is Not Null,""" & "-" & """ & #PAON_END_NUMBER & #PAON_END_SUFFIX, Null)", "HouseNumber")
            .addMatchField(24, "PAON_TEXT", "BuildingName")
            .addMatchField(15, "STREET_DESCRIPTOR", "Street")
            .addMatchField(15, "LOCALITY_NAME", "DependentLocality")
            ' POST_TOWN is read from record 24, whose 7.3 layout carries POSTCODE and POST_TOWN
            ' columns. The Premium joined schema takes TOWN_NAME from record 15 instead.
            .addMatchField(24, "POST_TOWN", "PostTown")
            .addMatchField(15, "ADMINISTRATIVE_AREA", "CountyName")
            .addMatchField(24, "POSTCODE", "PostCode")
            .addMatchField(21, "X_COORDINATE", "Easting")
            .addMatchField(21, "Y_COORDINATE", "Northing")
            .addMatchField(24, "LOGICAL_STATUS", "AddressPO")
            .addMatchField(24, "CHANGE_TYPE", "ChangeType")
            .addMatchField(24, "LAST_UPDATE_DATE", "ChangeDate")

            ' Same link chain as the Premium joined schema, without the record 31 LEFT join.
            ' Organisation needs no extra join because it is mapped from record 21.
            .addLinkField("tmpInput21", "UPRN", "tmpInput24", "UPRN", "INNER")
            .addLinkField("tmpInput24", "USRN", "tmpInput11", "USRN", "INNER")
            .addLinkField("tmpInput11", "USRN", "tmpInput15", "USRN", "INNER")
        End With
        Return dsDTF
    End Function

    ''' <summary>
    ''' Builds the NLPG 7.3 street schema, identical to loadABPr_Street except that the record 15
    ''' description column is STREET_DESCRIPTOR, the name the 7.3 record 15 layout uses.
    ''' </summary>
    Public Function loadDTF73_Street() As DataSchema
        Dim dsDTFSt As DataSchema
        dsDTFSt = New DataSchema(9, "YYYY-MM-DD", 10)
        With dsDTFSt
            .addMatchField(11, "Str(#USRN)", "OSAPR")
            .addMatchField(15, "STREET_DESCRIPTOR", "Street")
            .addMatchField(15, "LOCALITY_NAME", "DependentLocality")
            .addMatchField(15, "TOWN_NAME", "PostTown")
            .addMatchField(15, "ADMINISTRATIVE_AREA", "CountyName")
            .addMatchField(11, "STREET_START_X", "Start_Easting")
            .addMatchField(11, "STREET_START_Y", "Start_Northing")
            .addMatchField(11, "STREET_END_X", "End_Easting")
            .addMatchField(11, "STREET_END_Y", "End_Northing")
            .addMatchField(11, "STATE", "AddressPO")
            .addMatchField(15, "CHANGE_TYPE", "ChangeType")
            .addMatchField(11, "LAST_UPDATE_DATE", "ChangeDate")

            .addLinkField("tmpInput11", "USRN", "tmpInput15", "USRN", "INNER")
        End With

        Return dsDTFSt
    End Function

    ''' <summary>
    ''' Declares the same 20 columns as loadABPr_11, but with RECORD_ENTRY_DATE and LAST_UPDATE_DATE
    ''' placed before STREET_START_DATE and STREET_END_DATE. No targets are mapped here; the 7.3
    ''' joined schemas name record 11 columns directly.
    ''' </summary>
    Public Function loadDTF73_11() As DataSchema
        Dim dsDTF As DataSchema
        dsDTF = New DataSchema(20, "YYYY-MM-DD", 10)
        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     ' 1
            .addSrcField("CHANGE_TYPE", "System.String", 1)     ' 2
            .addSrcField("PRO_ORDER", "System.Integer", -1)    '  3
            .addSrcField("USRN", "System.Integer", -1)   '  4
            .addSrcField("RECORD_TYPE", "System.String", 1)     '  5
            .addSrcField("SWA_ORG_REF_NAMING", "System.Integer", -1)   '  6
            .addSrcField("STATE", "System.Integer", -1)    '  7
            .addSrcField("STATE_DATE", "System.Date", -1)     '  8
            .addSrcField("STREET_SURFACE", "System.Integer", -1)    '  9
            .addSrcField("STREET_CLASSIFICATION", "System.Integer", -1)    ' 10
            .addSrcField("VERSION", "System.Integer", -1)   ' 11
            .addSrcField("RECORD_ENTRY_DATE", "System.Date", -1)   ' 12
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)     ' 13
            .addSrcField("STREET_START_DATE", "System.Date", -1)     ' 14
            .addSrcField("STREET_END_DATE", "System.Date", -1)     ' 15
            .addSrcField("STREET_START_X", "System.Double", -1)       ' 18
            .addSrcField("STREET_START_Y", "System.Double", -1)       ' 19
            .addSrcField("STREET_END_X", "System.Double", -1)       ' 20
            .addSrcField("STREET_END_Y", "System.Double", -1)       ' 21
            .addSrcField("STREET_TOLERANCE", "System.Integer", -1)    ' 22

        End With

        Return dsDTF

    End Function

    ''' <summary>
    ''' Declares nine columns that match loadABPr_15 except that the description column is
    ''' STREET_DESCRIPTOR. No targets are mapped here.
    ''' </summary>
    Public Function loadDTF73_15() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(9, "YYYY-MM-DD", 10)
        '15 SDP (LC not used)
        '10 Record identifier Integer - " 15"
        '20 Change type String(1)
        '30 Pro order Integer
        '40 Street reference number Integer
        '50 Street description String(100)
        '60 Locality Name String(35)
        '70 Town Name String(30)
        '80 Administrative area String(30)
        '90 Language String(3) - A code expressing the language in which the text is written. 

        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     ' 1
            .addSrcField("CHANGE_TYPE", "System.String", 1)     ' 2
            .addSrcField("PRO_ORDER", "System.Integer", -1)    '  3
            .addSrcField("USRN", "System.Integer", -1)   '  4
            .addSrcField("STREET_DESCRIPTOR", "System.String", 100)      '5
            .addSrcField("LOCALITY_NAME", "System.String", 35)      '6
            .addSrcField("TOWN_NAME", "System.String", 30)      '7
            .addSrcField("ADMINISTRATIVE_AREA", "System.String", 30)      '8
            .addSrcField("LANGUAGE", "System.String", 3)      '9

        End With

        Return dsDTF

    End Function

    ''' <summary>
    ''' Declares the 23-column layout of NLPG 7.3 record 21, a subset of the field list in the
    ''' comment block below. It includes the ORGANISATION column from which loadDTF73_Full maps
    ''' Organisation. No targets are mapped here.
    ''' </summary>
    Public Function loadDTF73_21() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(23, "YYYY-MM-DD", 10)
        '21 BLPU
        '10 Record identifier Integer - " 21"
        '20 Change type String(1)
        '30 Pro order Integer
        '40 Uprn Integer
        '50 Logical status Integer
        '60 Blpu state Integer
        '70 Blpu state date Date
        '80 Blpu class String(4)
        '90 Parent UPRN Integer
        '100 X_coordinate Number(7,2)
        '110 Y_coordinate Number(8,2)
        '120 Rpc Integer
        '130 Local custodian code Integer
        '140 Start date Date
        '150 End date Date
        '160 Last update date Date
        '170 Entry date Date
        '180 Authority Code Integer
        '190 Admin Area Code Integer
        '200 In use As Is Integer - Indicates if the BLPU is In use As Residential, retail, industrial, parking etc... (i.e. what the property is used for) as designated in the NLPG.
        '210 Secondary Classification Integer - Indicates if there is a situation with the use of the property.
        '220 Primary Classification String(3) Indicates what the property is designed for, e. g. niversity in XG, education purposes in VM
        '230 Organisation String(100) - Used for organisations residing within the property that are not listed on the Organisations (Org_Rcd) file. 
        '240 Ward Code String(10)
        '250 Parish Code String(10)
        '260 Multi Occ Count Integer
        '270 Address Base Records On Integer - Identifies if the current record is a duplicate of the record on the Address base(not currently populated). 
        '280 Custodian One Integer - Used by local authority to indicate if the record has been changed by them to make good existing data. 
        '290 Custodian Two Integer
        '300 Can Key String(14)
        '310 Pro Order Integer

        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     ' 1
            .addSrcField("CHANGE_TYPE", "System.String", 1)     ' 2
            .addSrcField("PRO_ORDER", "System.Integer", -1)     ' 3
            .addSrcField("UPRN", "System.Integer", -1)    '  4
            .addSrcField("LOGICAL_STATUS", "System.Integer", -1)    '  5
            .addSrcField("BLPU_STATE", "System.Integer", -1)    ' 6
            .addSrcField("BLPU_STATE_DATE", "System.Date", -1)    '  7
            .addSrcField("BLPU_CLASS", "System.String", 4)    '  8
            .addSrcField("PARENT_UPRN", "System.Integer", -1)   '  9
            .addSrcField("X_COORDINATE", "System.Double", -1)    ' 10
            .addSrcField("Y_COORDINATE", "System.Double", -1)    ' 11
            .addSrcField("RPC", "System.Integer", -1)   ' 12
            .addSrcField("LOCAL_CUSTODIAN_CODE", "System.Integer", -1)    ' 13
            .addSrcField("START_DATE", "System.Date", -1)   ' 14
            .addSrcField("END_DATE", "System.Date", -1)     ' 15
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)    ' 16
            .addSrcField("ENTRY_DATE", "System.Date", -1)    ' 17
            ' loadDTF73_Full reads Organisation from this column through its record 21 match
            ' entry.
            .addSrcField("ORGANISATION", "System.String", 100)     ' 18
            .addSrcField("WARD_CODE", "System.String", 10)    ' 19
            .addSrcField("PARISH_CODE", "System.String", 10)    ' 20
            .addSrcField("CUSTODIAN_ONE", "System.Integer", -1)    ' 21
            .addSrcField("CUSTODIAN_TWO", "System.Integer", -1)   '22
            .addSrcField("CAN_KEY", "System.String", 14)     '23

        End With

        Return dsDTF

    End Function

    ''' <summary>
    ''' Declares the 30-column layout of NLPG 7.3 record 24. After LEVEL it places POSTAL_ADDRESS,
    ''' POSTCODE and POST_TOWN, where the Premium record 24 layout has USRN_MATCH_INDICATOR and
    ''' AREA_NAME. loadDTF73_Full maps PostCode and PostTown from here; this function maps nothing
    ''' itself.
    ''' </summary>
    Public Function loadDTF73_24() As DataSchema
        Dim dsDTF As DataSchema

        dsDTF = New DataSchema(18, "YYYY-MM-DD", 10)

        '10 Record identifier Integer - " 24"
        '20 Change type String(1)
        '30 Pro order Integer
        '40 Uprn Integer
        '50 Lpi key String(14) - This combines elements of the address into a unique address ID.
        '60 Language String(3) - A code expressing the language in which the text is written. Not currently populated. 
        '70 Logical status Integer
        '80 Start date Date
        '90 End date Date
        '100 Entry date Date
        '110 Last update date Date
        '120 SAON start number Integer
        '130 SAON start suffix String(2)
        '140 SAON end number Integer
        '150 SAON end suffix String(2)
        '160 SAON text String(90) - This field contains the Secondary Addressable Object/Sub -Building Name, Flat, Room or Unit, e .g. First Floor Flat, Room 5, Unit A .
        '170 PAON start number Integer
        '180 PAON start suffix String(2)
        '190 PAON end number Integer
        '200 PAON end suffix String(2)
        '210 PAON text String(90) - This field contains the Primary Addressable Object Name/Building Name or Multiple Number, e.g. 5 or 10-12.
        '220 Usrn Integer
        '230 USRN Match Indicator String(1)
        '240 Area Name String(35)
        '250 Level String(30) - States whether it is on the ground floor, 1st floor etc...
        '260 Official Flag String(1)
        '270 Pro order Integer

        With dsDTF
            .addSrcField("RECORD_IDENTIFIER", "System.Integer", -1)     ' RECORD_ID
            .addSrcField("CHANGE_TYPE", "System.String", 1)     ' CHANGE_TY
            .addSrcField("PRO_ORDER", "System.Integer", -1)    '  PRO_ORDER
            .addSrcField("UPRN", "System.Integer", -1)   '  UPRN
            .addSrcField("LPI_KEY", "System.String", 14)     '  LPI_KEY
            .addSrcField("LANGUAGE", "System.String", 3)     ' LANGUAGE
            .addSrcField("LOGICAL_STATUS", "System.Integer", -1)    ' LOGICAL_S
            .addSrcField("START_DATE", "System.Date", -1)    '  START_DATE
            .addSrcField("END_DATE", "System.Date", -1)   '  END_DATE
            .addSrcField("ENTRY_DATE", "System.Date", -1)     '  ENTRY_DATE
            .addSrcField("LAST_UPDATE_DATE", "System.Date", -1)    '  LAST_UPDAT
            .addSrcField("SAON_START_NUMBER", "System.Integer", -1)    '  SAON_START_NUMBER
            .addSrcField("SAON_START_SUFFIX", "System.String", 2)   '  SAON_START_SUFFIX
            .addSrcField("SAON_END_NUMBER", "System.Integer", -1)   '  SAON_END_NUMBER
            .addSrcField("SAON_END_SUFFIX", "System.String", 2)     '  SAON_END_SUFFIX
            .addSrcField("SAON_TEXT", "System.String", 90)      ' SAON_TEXT
            .addSrcField("PAON_START_NUMBER", "System.Integer", -1)    '  PAON_START_NUMBER
            .addSrcField("PAON_START_SUFFIX", "System.String", 2)    '  PAON_START_SUFFIX
            .addSrcField("PAON_END_NUMBER", "System.Integer", -1)    '  PAON_END_NUMBER
            .addSrcField("PAON_END_SUFFIX", "System.String", 2)   '  PAON_END_SUFFIX
            .addSrcField("PAON_TEXT", "System.String", 90)   ' PAON_TEXT
            .addSrcField("USRN", "System.Integer", -1)   '  USRN
            .addSrcField("LEVEL", "System.String", 30)   ' LEVEL
            .addSrcField("POSTAL_ADDRESS", "System.String", 1)   '  POSTAL
            ' Along with POST_TOWN on the next line, this is the record 24 column that
            ' loadDTF73_Full maps, here to PostCode.
            .addSrcField("POSTCODE", "System.String", 10)    '  POSTCODE_L
            .addSrcField("POST_TOWN", "System.String", 30)    '  POSTAL_ADD
            .addSrcField("OFFICIAL_FLAG", "System.String", 1)    '  OFFICIAL_F
            .addSrcField("CUSTODIAN_ONE", "System.Integer", -1)    '  CUSTODIAN
            .addSrcField("CUSTODIAN_TWO", "System.Integer", -1)    '  CUSTODIAN
            .addSrcField("CAN_KEY", "System.String", 14)    '  CAN_KEY
        End With

        Return dsDTF

    End Function

End Module
