' Declares the site-portal settings classes and a long set of enumerations, all nested inside
' Core, for tax reporting, leave accrual, allowances, clocking, permissions and printing. No
' method here acts on them. The classes are bags of public fields whose initializers supply each
' new instance's defaults, and SitePortalSettings creates one instance of every feature class, so
' its nested blocks start out non-null. Enum members without an explicit value are numbered 0, 1,
' 2 and so on in declaration order. Any stored or compared number therefore depends on that order,
' and new members belong at the end of their enum.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml.Serialization
Imports System.Reflection
Imports Newtonsoft.Json

Partial Public Class Core
    Partial Public Class SitePortalSettings
        ''' <summary>
        ''' Every field is public and has an initializer, so a freshly built instance already holds
        ''' the values shown. All the Boolean options start False except AllowManualClock, which
        ''' starts True.
        ''' </summary>
        <APIChange()> Public IsActive As Boolean = False
        <APIChange()> Public Enabled As Boolean = False
        <APIChange()> Public CompareLveTplOnFirstPub As Boolean = False
        ''' <summary>
        ''' Neither the hours figure nor the start-time text is range-checked or format-checked
        ''' here; both keep whatever is assigned.
        ''' </summary>
        <APIChange()> Public BusinessHrs As Double = 0
        <APIChange()> Public BusinessStartsAt As String = ""
        ''' <summary>
        ''' Each settings instance builds its own OptionalString here, so changing this object on
        ''' one instance never changes it on another.
        ''' </summary>
        <APIChange()> Public EmailLeaveAndAvailabilityToAdmin As New OptionalString
        <APIChange()> Public AllowManualClock As Boolean = True
        <APIChange()> Public AllowBlankLocOnManualClock As Boolean = False
        <APIChange()> Public ShowClockTimes As Boolean = False
        <APIChange()> Public ShowPaidTimes As Boolean = False
        <APIChange()> Public EnableLogBook As Boolean = False
        <APIChange()> Public TimeOffsetID As String = ""
        <APIChange()> Public GPSAccuracyLow As Boolean = False
        <APIChange()> Public UseDeptEmails As Boolean = False
        <APIChange()> Public ShowSurnameFirst As Boolean = False
        ''' <summary>
        ''' Each feature block is created with New, so code can read, for example,
        ''' LeaveRequest.Enabled on a new instance without a Nothing check. Every block that has an
        ''' Enabled field starts with it False.
        ''' </summary>
        <APIChange()> Public LateClkAlert As New LateClockSettings
        <APIChange()> Public LeaveRequest As New LeaveRequestSettings
        <APIChange()> Public StaffNote As New StaffNoteSettings
        <APIChange()> Public ViewRoster As New ViewRosterSettings
        <APIChange()> Public Availability As New AvailabilitySettings
        <APIChange()> Public PublishRoster As New PublishRosterSettings
        <APIChange()> Public ClockNotes As New ClockNotesSettings
        <APIChange()> Public ShiftSwap As New ShiftSwapSettings
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LateClockSettings
        <APIChange()> Public PNtoEmp As Boolean = False
        ''' <summary>
        ''' The clock-in and clock-out checks are built with the same arguments, False and 15, so
        ''' both start out alike. Each still gets its own OptionalInteger object.
        ''' </summary>
        <APIChange()> Public CheckClockIn As New OptionalInteger(False, 15)
        <APIChange()> Public CheckClockOut As New OptionalInteger(False, 15)
        ''' <summary>
        ''' These recipient fields are plain strings; nothing here validates their contents.
        ''' </summary>
        <APIChange()> Public EmailAlertsTo As String = ""
        <APIChange()> Public PushAlertsTo As String = ""
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AvailabilitySettings
        <APIChange()> Public Enabled As Boolean = False
        ''' <summary>
        ''' The same keyed String-to-String list, marked APIKeyFieldName("Key"), also appears in
        ''' PublishRosterSettings, LeaveRequestSettings and StaffNoteSettings. Each instance of each
        ''' of these four classes gets its own empty list.
        ''' </summary>
        <APIKeyFieldName("Key"), APIChange()> Public DeptsEmail As New APIDictionaryList(Of String, String)
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PublishRosterSettings
        <APIChange()> Public UseSnapshot As Boolean = False
        <APIChange()> Public RepublishOptional As Boolean = False
        <APIChange()> Public Footer As New OptionalString
        <APIChange()> Public EmailPubChangeByDept As Boolean = False
        <APIChange()> Public EnablePubChange As Boolean = False
        <APIChange()> Public EmailPubChange As Boolean = False
        ''' <summary>
        ''' Like every other flag in this class, these publish-change options are independent
        ''' fields. Nothing here enforces any combination between them, such as requiring
        ''' EnablePubChange before EmailPubChange.
        ''' </summary>
        <APIChange()> Public TreatFirstPubAsPubChange As Boolean = False
        <APIChange()> Public RequirePubChangeConfirm As Boolean = False
        <APIKeyFieldName("Key"), APIChange()> Public DeptsEmail As New APIDictionaryList(Of String, String)
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class LeaveRequestSettings
        <APIChange()> Public Enabled As Boolean = False
        <APIChange()> Public AllowBackDate As Boolean = False
        <APIChange()> Public AllowIntoFinalisedRoster As Boolean = False
        <APIChange()> Public AllowIntoPublishedRoster As Boolean = False
        <APIChange()> Public HideLeaveReqIfBooked As Boolean = False
        <APIChange()> Public MaxCountForDay As Integer = 0
        ''' <summary>
        ''' This is a string rather than an enum, so nothing in the type limits its values. Any
        ''' check against it is a text comparison with the default "None".
        ''' </summary>
        <APIChange()> Public ShowLeaveCal As String = "None"
        <APIChange()> Public EmailStaffOnChanges As Boolean = False
        <APIChange()> Public AdminCanApproveOwnLeave As Boolean = False
        <APIKeyFieldName("Key"), APIChange()> Public DeptsEmail As New APIDictionaryList(Of String, String)
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class StaffNoteSettings
        <APIChange()> Public Enabled As Boolean = False
        <APIChange()> Public EmailToEmployer As New OptionalString
        ''' <summary>
        ''' This flag is separate from SitePortalSettings.UseDeptEmails, and setting one leaves the
        ''' other unchanged.
        ''' </summary>
        <APIChange()> Public UseDeptEmails As Boolean = False
        <APIKeyFieldName("Key"), APIChange()> Public DeptsEmail As New APIDictionaryList(Of String, String)
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ViewRosterSettings
        <APIChange()> Public Enabled As Boolean = False
        <APIChange()> Public AllowViewUnpublished As Boolean = False
        <APIChange()> Public AllowViewComplete As Boolean = False
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ClockNotesSettings
        <APIChange()> Public Enabled As Boolean = False
        ''' <summary>
        ''' Besides ShowLeaveCal, this is the only string in these settings classes that starts
        ''' non-empty.
        ''' </summary>
        <APIChange()> Public ButtonText As String = "Add Note"
        <APIChange()> Public FixedText As String = ""
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ShiftSwapSettings
        <APIChange()> Public Enabled As Boolean = False
        <APIChange()> Public UseDisplayName As Boolean = False
        <APIChange()> Public UpdateRoster As Boolean = False
        <APIChange()> Public EmailRequestTo As String = ""
        <APIChange()> Public PushRequestTo As String = ""
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRSettings
        ''' <summary>
        ''' There is no initializer, but a Boolean field defaults to False anyway, so a new instance
        ''' matches the other classes' False defaults.
        ''' </summary>
        <APIChange()> Public UseSiteGroups As Boolean
    End Class
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class NFSettings
        <APIChange()> Public Use As Boolean = False
        ''' <summary>
        ''' The token is an ordinary public field, so any serializer that writes public fields
        ''' writes it together with the rest of the class.
        ''' </summary>
        <APIChange()> Public Token As String = ""
        <APIChange()> Public SiteName As String = ""
    End Class

    ''' <summary>
    ''' The class is Private, so only code inside Core can create or read it.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Private Class TokenResult
        Public RefreshToken As String = ""
        Public SessionToken As String = ""
        ''' <summary>
        ''' An unassigned Date holds Date.MinValue, which compares earlier than any real time. An
        ''' expiry that was never set therefore always looks already passed.
        ''' </summary>
        Public TokenExpiry As Date
    End Class

    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum AFMDataOrientation
        Horizontal
        Vertical
    End Enum

    ''' <summary>
    ''' ExternalPayrollCode is 0, so it is the value of any AFMStaffMatching field that has not been
    ''' assigned.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum AFMStaffMatching
        ExternalPayrollCode
        Surname_First_Name
        Surname_Comma_First_Name
        ExternalPayrollCode_Surname_Comma_First_Name
        FirstName_Space_Surname
    End Enum

    ''' <summary>
    ''' Task_KN is 7 here, while Task in ATOAllowanceType_Combined is 6. Casting a Combined value by
    ''' number would turn Task into Other_Allowance_OD, so converting between these enums needs an
    ''' explicit mapping.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOAllowanceType
        Cents_per_Kilometre_CD 'deprecated
        Award_Transport_Payment_AD
        Laundry_LD
        Overtime_Meal_Allowance_MD
        Travel_Allowance_or_Overseas_Accommodation_RD
        Tool_Allowance_TD
        Other_Allowance_OD
        Task_KN
        Qualifications_or_Certificates_QN
    End Enum
    ''' <summary>
    ''' This list merges the members of ATOAllowanceType and ATOOtherAllowanceType, and its numbers
    ''' line up with neither past Tool_Allowance. For example, Non_Deductible is 8 here but
    ''' Non_Deductible_ND is 0.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOAllowanceType_Combined
        Cents_per_Kilometre   'LS = Other_Allowance_OD Code = CD
        Award_Transport_Payment 'LS = Other_Allowance_OD Code = AD
        Laundry   'LS = Other_Allowance_OD Code = LD
        Overtime_Meal_Allowance   'LS = Other_Allowance_OD Code = MD
        Travel_Allowance_or_Overseas_Accommodation  'LS = Other_Allowance_OD Code = RD
        Tool_Allowance  'LS = Other_Allowance_OD Code = TD
        Task 'LS = Task_KN and self to set ATO Catagory to KN
        Qualifications_or_Certificates 'LS = Qualifications_or_Certificates_QN and self to set ATO Catagory to QN
        Non_Deductible  'LS = Other_Allowance_OD Code = ND
        Uniform    'LS = Other_Allowance_OD Code = U1
        Private_Vehicle   'LS = Other_Allowance_OD Code = V1
        Home_Office  'LS = Other_Allowance_OD Code H1
        Transport_or_Fares 'LS = Other_Allowance_OD Code = T1
        General 'LS = Other_Allowance_OD Code = G1
    End Enum
    ''' <summary>
    ''' NotSupplied is 0, so an unassigned cessation field reads as NotSupplied rather than as one
    ''' of the real reasons.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOCessationType
        NotSupplied
        Voluntary_V
        Ill_Health_I
        Deceased_D
        Redundancy_R
        Dismissal_F
        Contract_Ended_C
        Transfer_T
    End Enum
    ''' <summary>
    ''' NotSupplied is 0, and the remaining members follow from 1 in the order listed. Inserting a
    ''' member anywhere shifts the number of every member after it.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOCountry
        NotSupplied
        ad
        ae
        af
        ag
        ai
        al
        am
        ao
        aq
        ar
        ''' <summary>
        ''' The square brackets let VB keywords such as As, Do, In, Is, Me and To serve as member
        ''' names. Code referring to these members must keep the brackets.
        ''' </summary>
        [as]
        at
        au
        aw
        ax
        az
        ba
        bb
        bd
        be
        bf
        bg
        bh
        [bi]
        bj
        bl
        bm
        bn
        bo
        bq
        br
        bs
        bt
        bv
        bw
        by
        bz
        ca
        cc
        cd
        cf
        cg
        ch
        ci
        ck
        cl
        cm
        cn
        co
        cr
        cu
        cv
        cw
        cx
        cy
        cz
        de
        dj
        dk
        dm
        [do]
        dz
        ec
        ee
        eg
        eh
        er
        es
        et
        fi
        fj
        fk
        fm
        fo
        fr
        ga
        gb
        gd
        ge
        gf
        gg
        gh
        gi
        gl
        gm
        gn
        gp
        gq
        gr
        gs
        gt
        gu
        gw
        gy
        hk
        hm
        hn
        hr
        ht
        hu
        id
        ie
        il
        im
        [in]
        io
        iq
        ir
        [is]
        it
        je
        jm
        jo
        jp
        ke
        kg
        kh
        ki
        km
        kn
        kp
        kr
        kw
        ky
        kz
        la
        lb
        lc
        li
        lk
        lr
        ls
        lt
        lu
        lv
        ly
        ma
        mc
        md
        [me]
        mf
        mg
        mh
        mk
        ml
        mm
        mn
        mo
        mp
        mq
        mr
        ms
        mt
        mu
        mv
        mw
        mx
        my
        mz
        na
        nc
        ne
        nf
        ng
        ni
        nl
        no
        np
        nr
        nu
        nz
        om
        pa
        pe
        pf
        pg
        ph
        pk
        pl
        pm
        pn
        pr
        ps
        pt
        pw
        py
        qa
        re
        ro
        rs
        ru
        rw
        sa
        sb
        sc
        sd
        se
        sg
        sh
        si
        sj
        sk
        sl
        sm
        sn
        so
        sr
        ss
        st
        sv
        sx
        sy
        sz
        tc
        td
        tf
        tg
        th
        tj
        tk
        tl
        tm
        tn
        [to]
        tr
        tt
        tv
        tw
        tz
        ua
        ug
        um
        us
        uy
        uz
        va
        vc
        ve
        vg
        vi
        vn
        vu
        wf
        ws
        ye
        yt
        za
        zm
        zw
    End Enum
    ''' <summary>
    ''' There is no NotSupplied member here, so an unassigned field reads as Fees_F (0) and looks
    ''' the same as a deliberate Fees_F. ATOETPType, ATOIncomeType and ATOLeaveType likewise default
    ''' to their first member.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATODeductionType
        Fees_F
        Workplace_Giving_W
        Child_Support_Garnishee_G
        Child_Support_Deduction_D
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOETPType
        Redundancy_R
        Other_O
        Split_TypeR_S
        Split_TypeO_P
        Dependant_D
        Non_Dependant_N
        Split_TypeN_B
        Trustee_T
    End Enum
    ''' <summary>
    ''' Full_Time_F is 0, so it is what an unassigned employment-basis field holds.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOEmploymentBasis
        Full_Time_F
        Part_Time_P
        Casual_C
        Labour_Hire_L  'Now the same as Full-Time
        Voluntary_Agreement_V
        Death_Beneficiary_D
        Non_Employee_N
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOFringeBenefitType
        Taxable_T
        Exempt_X
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum ATOIncomeType
        Salary_and_Wages_SAW
        Closely_Held_Payees_CHP
        Inbound_Assignees_to_Australia_IAA
        Working_Holiday_Makers_WHM
        Seasonal_Worker_Programme_SWP
        Foreign_Employment_FEI
        Joint_Petroleum_Development_Area_JPD
        Voluntary_Agreement_VOL
        Labour_Hire_LAB
        Other_Specified_Payments_OSP
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOLeaveType
        Cashout_C
        Unused_on_Termination_U
        Paid_Parental_P
        Workers_Compensation_W
        Ancillary_and_Defence_A
        Other_Paid_O
    End Enum
    ''' <summary>
    ''' A_Type_R and A_Type_T are separate members with values 0 and 1, and B through W continue
    ''' from 2 to 5.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOLumpSumType
        A_Type_R
        A_Type_T
        B
        D
        E
        W
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOMedicareLevyExemptionOptions
        NotApplicable_X
        Half_H
        Full_F
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOMedicareLevySurchargeOptions
        NotApplicable_X
        Tier_1
        Tier_2
        Tier_3
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOOtherAllowanceType
        Non_Deductible_ND
        Uniform_U1
        Private_Vehicle_V1
        Home_Office_H1
        Transport_or_Fares_T1
        General_G1
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOSalarySacrificeType
        Superannuation_S
        Other_Employee_Benefits_O
    End Enum
    ''' <summary>
    ''' NotSupplied is 0 and AAT is 1, so the states run from 1 to 9 in the order listed.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOState
        NotSupplied
        AAT
        ACT
        NSW
        NT
        QLD
        SA
        TAS
        VIC
        WA
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOSuperannuationType
        Guarantee_L
        Ordinary_Time_Earnings_O
        RESC_R
    End Enum
    ''' <summary>
    ''' Foreign_Tax_Resident_F has value 5. Removing it would renumber every later option, for
    ''' example turning Australian_Tax_Resident_A from 6 into 5.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOTaxOptions
        NotSupplied
        Tax_Free_Threshold_T
        No_Tax_Free_Threshold_N
        Daily_Work_Pattern_D
        Promotional_Activity_or_Programme_P
        Foreign_Tax_Resident_F  'This is replaced by OtherCountry field and use of other Isocode !
        Australian_Tax_Resident_A
        Registered_WHM_R
        Unregistered_WHM_U
        Commissioners_Instalment_Rate_C
        Other_Rate_O
        Pensioner_Single_S
        Pensioner_Married_M
        Pensioner_Illness_I
        Downward_Variation_V
        Death_Beneficiary_B
        Non_Employee_Z
    End Enum
    ''' <summary>
    ''' NotSupplied is 0, so only an explicit assignment records one of the exemption codes.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ATOTFNExemptionCode
        NotSupplied
        No_TFN_quoted
        Payee_applying_for_a_TFN
        Payee_under_18
        Payee_is_a_pensioner
    End Enum
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum ATOTaxScale
        NotSupplied
        Regular_R
        Actors_A
        Horticulturists_and_Shearers_C
        Seniors_and_Pensioners_S
        Working_Holiday_Makers_H
        Seasonal_Worker_Programme_W
        Foreign_Resident_F
        No_TFN_N
        ATO_Defined_D
        Voluntary_Agreement_V
    End Enum
    ''' <summary>
    ''' Each member is a distinct power of two, so several permissions combine into one Integer with
    ''' Or and are tested with And. For example, MODIFY_ROSTERS Or UNFINALISE_ROSTERS = 2048 Or 4096
    ''' = 6144, and (6144 And 4096) &lt;&gt; 0 shows that UNFINALISE_ROSTERS is set.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum AccessUserPermissions
        SEE_FINANCIALS = 1
        SUBMIT_TIMESHEETS = 2
        COMPLETE_END_OF_DAY = 4
        MODIFY_STAFF_LIST = 8
        PROCESS_PAYROLLS = 16
        ''' <summary>
        ''' The DENY_ members are ordinary bits like the others; this enum gives them no special
        ''' handling.
        ''' </summary>
        DENY_ROSTER_SETUP = 32
        SEE_ADMIN_FINANCIALS = 64
        SHOW_SALES_PERCENTAGE = 128
        DENY_REVIEW_CONFIRMED_END_OF_DAY = 256
        MODIFY_CLOCK_TIMES = 512
        ACCESS_LEAVE = 1024
        MODIFY_ROSTERS = 2048
        UNFINALISE_ROSTERS = 4096
        MODIFY_END_OF_DAY = 8192
        DENY_ASSIGN_STAFF_DEPT = 16384
        DENY_ACCESS_REPORT = 32768
        PAYROLL_MODULE = 65536
        ''' <summary>
        ''' HR_MODULE is 131072, the highest of the 18 bits. Setting all of them gives 262143, and a
        ''' new permission would take the next bit, 262144.
        ''' </summary>
        HR_MODULE = 131072
    End Enum
    ''' <summary>
    ''' END_USER is 0, so an unassigned account-type field reads as END_USER.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum AccountType
        END_USER
        DEMO_WAGELOCH
        DEMO_CLIENT
        TESTING
    End Enum

    ''' <summary>
    ''' not_set is given -1, but a field of this type still defaults to 0, which is
    ''' accrue_fixed_hours_per_week. Code must assign not_set explicitly to mark a basis as unset.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum AccrualBasis  'there can be 365 versions of these !!!
        not_set = -1
        accrue_fixed_hours_per_week = 0 'the default basis
        accrue_fixed_hours_per_fortnight
        accrue_fixed_hours_per_non_overtime_hour_worked
        top_up_hours_each_year_worked
        no_accrual
        accrue_fixed_hours_per_year_worked_from_date
        nz_accrue_fixed_days_per_year_worked_from_date
        top_up_days_each_year_worked
        state_based_accrue_weeks_per_year_worked 'VIC
        nz_accrue_fixed_weeks_per_year_worked
        ' The bases below are named by the program's accrual code; they follow the numbered ones.
        accrue_fixed_days_per_month_and_date
        accrue_fixed_days_per_year
        accrue_fixed_days_per_year_worked_from_date
        au_accrue_four_weeks_rate
        au_accrue_four_weeks_rate_first_year
        nz_accrue_by_days_per_annum
        nz_accrue_fixed_days_per_year
        nz_accrue_fixed_days_per_year_worked
        nz_accrue_fixed_hours_per_year
        nz_accrue_fixed_weeks_per_year
        nz_accrue_weeks_per_week_up_to_limit
        nz_accrue_weeks_per_year_worked
        uk_statutory
    End Enum

    ''' <summary>
    ''' Any Sub with the same eight parameters can be bound to this delegate: five descriptive
    ''' strings followed by four Long timings. EndPoint has no ByVal, but VB passes it ByVal by
    ''' default, so the signature is still all by value.
    ''' </summary>
    Private Delegate Sub AddDebugItemCallback(ByVal Server As String, ByVal Direction As String, EndPoint As String, ByVal JSON As String, ByVal SQLMs As Long, ByVal APIMs As Long, ByVal ServerMs As Long, ByVal RoundTripMs As Long)
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum AllowancePromptType
        Yes_Or_No
        Number_Input
        ' Prompt types the program's allowance code also handles.
        On_Off
        Duration
    End Enum
    ''' <summary>
    ''' Do_Not_Show_When_Clocking is 0, On_Clock_In is 1 and On_Clock_Out is 2, so Yes_All is 3. The
    ''' test (v And On_Clock_In) &lt;&gt; 0 is true for both On_Clock_In and Yes_All.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum AllowanceVisibility
        Do_Not_Show_When_Clocking
        On_Clock_In
        On_Clock_Out
        ' Shown on both clock in and clock out (On_Clock_In Or On_Clock_Out); the program's import of
        ' optional allowances creates entries with it.
        Yes_All
    End Enum

    ''' <summary>
    ''' BEFORE, AFTER, BETWEEN and OUTSIDE take the values 2 to 5 both here and in
    ''' AvailabilityTypes. Even so, the two are separate types, so comparing a value of one with the
    ''' other needs an explicit cast.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum ApplicTimeType
        NOT_APPLICABLE
        ALL_DAY
        BEFORE
        AFTER
        BETWEEN
        OUTSIDE
        ADD_A_UNIT_PER_SPLIT
    End Enum

    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum AvailabilityTypes
        ANY_TIME
        NOT_AT_ALL
        BEFORE
        AFTER
        BETWEEN
        OUTSIDE
    End Enum
    ''' <summary>
    ''' The members are numbered 0 to 6 in the order listed. The names of the first and last members
    ''' fix them at the two ends of that order, so any new collection belongs between them.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum BackupCollection
        MUST_BEGIN_WITH_GARVIDEX_LOCOPTS_USERSETTINGS_LEAVE_MAPPINGS_NOTES
        STAFF
        ACCRUALS_AVAILABILITY_SMS_RECEIVED
        CLOCKTIMES
        PAYDETAILS_PAYGROUPS_PUBHOLS_LOCHOLS
        TIMESHEETS_PAYSHEETS
        MUST_END_WITH_ROSTERS_ROTATIONS_TEMPLATES_PUBLISHED
    End Enum

    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum BreakPrinting
        BREAK_HOURS
        BREAK_TIMES
        DO_NOT_PRINT_BREAKS
    End Enum
    ''' <summary>
    ''' The members are numbered in declaration order. Set_to_be_all_hours_excluding_overtime is 10,
    ''' Add_this_to_each_public_holiday_worked is 25 and
    ''' Use_units_from_supplied_opt_allowance_for_role is 44. Inserting a member would shift the
    ''' number of every member after it.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum CalcType
        Set_to_be_the_same_as_column
        Fixed_each_day_plus_roles_at
        Fixed_each_week_plus_roles_at
        Fixed_each_fortnight_plus_roles_at
        Fixed_each_day_at_an_amount_specified_per_employee_less_roles
        Fixed_each_week_at_an_amount_specified_per_employee_less_roles
        Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles
        Add_this_to_each_day_worked
        Add_this_to_each_week_worked
        Add_this_to_each_fortnight_worked
        Set_to_be_all_hours_excluding_overtime
        Set_to_be_all_hours_including_overtime ' After 10
        Fixed_each_day_at_an_amount_specified_per_employee_plus_roles
        Fixed_each_week_at_an_amount_specified_per_employee_plus_roles
        Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles
        Add_a_unit_to_each_day_worked_over_this_many_hours_straight
        Fixed_each_day_less_roles_at
        Fixed_each_week_less_roles_at
        Fixed_each_fortnight_less_roles_at
        Add_a_unit_to_each_day_with_broken_shifts_spanning
        Compare_and_zero_least_expensive_columns
        Compare_and_zero_most_expensive_columns
        Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_least_expensive
        Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_most_expensive
        Add_this_to_each_day_worked_over_this_many_hours_straight
        Add_this_to_each_public_holiday_worked
        ''' <summary>
        ''' Salaried_weekly is 26 and Salaried_fortnightly is 27.
        ''' </summary>
        Salaried_weekly ' ONLY let through when validating file FROM GarviDex, ignore if in file
        Salaried_fortnightly ' ONLY let through when validating file FROM GarviDex, ignore if in file
        Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day
        Add_this_to_each_public_holiday_not_worked
        Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate
        Add_this_to_each_day_worked_over_this_many_hours
        Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate
        Set_to_be_flagged_hours_with_a_maximum
        Add_a_unit_to_each_day_where_break_between_broken_shifts_is
        Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive
        Add_this_for_each_split_worked
        Add_this_to_each_day_where_overtime_hours_are_more_than
        Add_this_to_each_day_worked_over_this_many_non_overtime_hours
        Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role
        Set_to_be_flagged_hours_with_a_maximum_per_day
        Add_this_to_each_day_with_any_hours
        Add_this_to_each_week_with_any_hours
        Add_this_to_each_fortnight_with_any_hours
        Use_units_from_supplied_opt_allowance_for_role
    End Enum

    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ClockMethod
        NO_CLOCKING
        PASSWORD
        U_ARE_U_4000
        RFID_KEY_TAG
        ACTATEK
        IRISHIELD
        FACE
    End Enum
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum CompactPrintingColour
        ''' <summary>
        ''' DEFAULT is bracketed because Default is a VB keyword; it is also the value 0 that an
        ''' unassigned field holds.
        ''' </summary>
        [DEFAULT]
        ROLE
        DEPT
        QUALIFICATION
    End Enum
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum CompactPrintingType
        ROLE_TIME
        DEPT_TIME
        DEPT_ROLE_TIME
        TIME_ONLY
    End Enum

    ''' <summary>
    ''' AU is 0, so an unassigned Country field reads as AU.
    ''' </summary>
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum Country
        AU
        NZ
    End Enum
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum DaylightSavingRule
        ACCEPT_LOCAL_SETTINGS
        FORCE_DAYLIGHT_SAVING
        FORCE_NORMAL
    End Enum
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Public Enum DefaultPayByMethod
        ROSTER
        CLOCK_TIMES
        ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES
        ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES
    End Enum
    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum DBJobMapping
        RoleAsClassOrProject
        DeptAsClassOrProject
    End Enum

    <System.Serializable(), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum DBRateTreatment
        ''' <summary>
        ''' UPDATE is 0, so a field of this type that is never assigned selects UPDATE rather than
        ''' CHECK_ONLY or NO_UPDATE_OR_CHECK.
        ''' </summary>
        UPDATE
        CHECK_ONLY
        NO_UPDATE_OR_CHECK
    End Enum

End Class
