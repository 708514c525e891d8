Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class french
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("cwLanguage.french", GetType(french).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property r1() As String
            Get
                Return ResourceManager.GetString("r1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r10() As String
            Get
                Return ResourceManager.GetString("r10", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r100() As String
            Get
                Return ResourceManager.GetString("r100", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1000() As String
            Get
                Return ResourceManager.GetString("r1000", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1001() As String
            Get
                Return ResourceManager.GetString("r1001", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1002() As String
            Get
                Return ResourceManager.GetString("r1002", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1003() As String
            Get
                Return ResourceManager.GetString("r1003", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1004() As String
            Get
                Return ResourceManager.GetString("r1004", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1005() As String
            Get
                Return ResourceManager.GetString("r1005", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1006() As String
            Get
                Return ResourceManager.GetString("r1006", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1007() As String
            Get
                Return ResourceManager.GetString("r1007", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1008() As String
            Get
                Return ResourceManager.GetString("r1008", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1009() As String
            Get
                Return ResourceManager.GetString("r1009", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r101() As String
            Get
                Return ResourceManager.GetString("r101", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1010() As String
            Get
                Return ResourceManager.GetString("r1010", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1011() As String
            Get
                Return ResourceManager.GetString("r1011", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1012() As String
            Get
                Return ResourceManager.GetString("r1012", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1013() As String
            Get
                Return ResourceManager.GetString("r1013", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1014() As String
            Get
                Return ResourceManager.GetString("r1014", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1015() As String
            Get
                Return ResourceManager.GetString("r1015", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1016() As String
            Get
                Return ResourceManager.GetString("r1016", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1017() As String
            Get
                Return ResourceManager.GetString("r1017", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1018() As String
            Get
                Return ResourceManager.GetString("r1018", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1019() As String
            Get
                Return ResourceManager.GetString("r1019", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r102() As String
            Get
                Return ResourceManager.GetString("r102", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1020() As String
            Get
                Return ResourceManager.GetString("r1020", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1021() As String
            Get
                Return ResourceManager.GetString("r1021", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1022() As String
            Get
                Return ResourceManager.GetString("r1022", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1023() As String
            Get
                Return ResourceManager.GetString("r1023", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1024() As String
            Get
                Return ResourceManager.GetString("r1024", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1025() As String
            Get
                Return ResourceManager.GetString("r1025", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1026() As String
            Get
                Return ResourceManager.GetString("r1026", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1027() As String
            Get
                Return ResourceManager.GetString("r1027", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1028() As String
            Get
                Return ResourceManager.GetString("r1028", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1029() As String
            Get
                Return ResourceManager.GetString("r1029", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r103() As String
            Get
                Return ResourceManager.GetString("r103", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1030() As String
            Get
                Return ResourceManager.GetString("r1030", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1031() As String
            Get
                Return ResourceManager.GetString("r1031", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1032() As String
            Get
                Return ResourceManager.GetString("r1032", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1033() As String
            Get
                Return ResourceManager.GetString("r1033", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1034() As String
            Get
                Return ResourceManager.GetString("r1034", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1035() As String
            Get
                Return ResourceManager.GetString("r1035", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1036() As String
            Get
                Return ResourceManager.GetString("r1036", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1037() As String
            Get
                Return ResourceManager.GetString("r1037", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1038() As String
            Get
                Return ResourceManager.GetString("r1038", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1039() As String
            Get
                Return ResourceManager.GetString("r1039", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r104() As String
            Get
                Return ResourceManager.GetString("r104", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r105() As String
            Get
                Return ResourceManager.GetString("r105", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1050() As String
            Get
                Return ResourceManager.GetString("r1050", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1051() As String
            Get
                Return ResourceManager.GetString("r1051", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1052() As String
            Get
                Return ResourceManager.GetString("r1052", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1053() As String
            Get
                Return ResourceManager.GetString("r1053", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1054() As String
            Get
                Return ResourceManager.GetString("r1054", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1055() As String
            Get
                Return ResourceManager.GetString("r1055", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1056() As String
            Get
                Return ResourceManager.GetString("r1056", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1057() As String
            Get
                Return ResourceManager.GetString("r1057", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1058() As String
            Get
                Return ResourceManager.GetString("r1058", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1059() As String
            Get
                Return ResourceManager.GetString("r1059", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r106() As String
            Get
                Return ResourceManager.GetString("r106", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1060() As String
            Get
                Return ResourceManager.GetString("r1060", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1061() As String
            Get
                Return ResourceManager.GetString("r1061", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1062() As String
            Get
                Return ResourceManager.GetString("r1062", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1063() As String
            Get
                Return ResourceManager.GetString("r1063", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1064() As String
            Get
                Return ResourceManager.GetString("r1064", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1065() As String
            Get
                Return ResourceManager.GetString("r1065", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1066() As String
            Get
                Return ResourceManager.GetString("r1066", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1067() As String
            Get
                Return ResourceManager.GetString("r1067", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1068() As String
            Get
                Return ResourceManager.GetString("r1068", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1069() As String
            Get
                Return ResourceManager.GetString("r1069", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r107() As String
            Get
                Return ResourceManager.GetString("r107", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1070() As String
            Get
                Return ResourceManager.GetString("r1070", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1071() As String
            Get
                Return ResourceManager.GetString("r1071", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1072() As String
            Get
                Return ResourceManager.GetString("r1072", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1073() As String
            Get
                Return ResourceManager.GetString("r1073", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1074() As String
            Get
                Return ResourceManager.GetString("r1074", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1075() As String
            Get
                Return ResourceManager.GetString("r1075", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1076() As String
            Get
                Return ResourceManager.GetString("r1076", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1077() As String
            Get
                Return ResourceManager.GetString("r1077", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1078() As String
            Get
                Return ResourceManager.GetString("r1078", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1079() As String
            Get
                Return ResourceManager.GetString("r1079", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r108() As String
            Get
                Return ResourceManager.GetString("r108", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1080() As String
            Get
                Return ResourceManager.GetString("r1080", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1081() As String
            Get
                Return ResourceManager.GetString("r1081", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1082() As String
            Get
                Return ResourceManager.GetString("r1082", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1083() As String
            Get
                Return ResourceManager.GetString("r1083", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1084() As String
            Get
                Return ResourceManager.GetString("r1084", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1085() As String
            Get
                Return ResourceManager.GetString("r1085", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1086() As String
            Get
                Return ResourceManager.GetString("r1086", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1087() As String
            Get
                Return ResourceManager.GetString("r1087", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1088() As String
            Get
                Return ResourceManager.GetString("r1088", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1089() As String
            Get
                Return ResourceManager.GetString("r1089", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r109() As String
            Get
                Return ResourceManager.GetString("r109", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1090() As String
            Get
                Return ResourceManager.GetString("r1090", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1091() As String
            Get
                Return ResourceManager.GetString("r1091", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1092() As String
            Get
                Return ResourceManager.GetString("r1092", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1093() As String
            Get
                Return ResourceManager.GetString("r1093", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1094() As String
            Get
                Return ResourceManager.GetString("r1094", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1095() As String
            Get
                Return ResourceManager.GetString("r1095", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1096() As String
            Get
                Return ResourceManager.GetString("r1096", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1097() As String
            Get
                Return ResourceManager.GetString("r1097", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1098() As String
            Get
                Return ResourceManager.GetString("r1098", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1099() As String
            Get
                Return ResourceManager.GetString("r1099", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r11() As String
            Get
                Return ResourceManager.GetString("r11", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r110() As String
            Get
                Return ResourceManager.GetString("r110", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1100() As String
            Get
                Return ResourceManager.GetString("r1100", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1101() As String
            Get
                Return ResourceManager.GetString("r1101", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1102() As String
            Get
                Return ResourceManager.GetString("r1102", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1103() As String
            Get
                Return ResourceManager.GetString("r1103", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1104() As String
            Get
                Return ResourceManager.GetString("r1104", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1105() As String
            Get
                Return ResourceManager.GetString("r1105", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1106() As String
            Get
                Return ResourceManager.GetString("r1106", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1107() As String
            Get
                Return ResourceManager.GetString("r1107", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1108() As String
            Get
                Return ResourceManager.GetString("r1108", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1109() As String
            Get
                Return ResourceManager.GetString("r1109", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r111() As String
            Get
                Return ResourceManager.GetString("r111", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1110() As String
            Get
                Return ResourceManager.GetString("r1110", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1111() As String
            Get
                Return ResourceManager.GetString("r1111", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1112() As String
            Get
                Return ResourceManager.GetString("r1112", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1113() As String
            Get
                Return ResourceManager.GetString("r1113", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1114() As String
            Get
                Return ResourceManager.GetString("r1114", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1115() As String
            Get
                Return ResourceManager.GetString("r1115", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1116() As String
            Get
                Return ResourceManager.GetString("r1116", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1117() As String
            Get
                Return ResourceManager.GetString("r1117", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1118() As String
            Get
                Return ResourceManager.GetString("r1118", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1119() As String
            Get
                Return ResourceManager.GetString("r1119", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r112() As String
            Get
                Return ResourceManager.GetString("r112", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1120() As String
            Get
                Return ResourceManager.GetString("r1120", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1121() As String
            Get
                Return ResourceManager.GetString("r1121", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1122() As String
            Get
                Return ResourceManager.GetString("r1122", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1123() As String
            Get
                Return ResourceManager.GetString("r1123", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1124() As String
            Get
                Return ResourceManager.GetString("r1124", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1125() As String
            Get
                Return ResourceManager.GetString("r1125", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1126() As String
            Get
                Return ResourceManager.GetString("r1126", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1127() As String
            Get
                Return ResourceManager.GetString("r1127", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1128() As String
            Get
                Return ResourceManager.GetString("r1128", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1129() As String
            Get
                Return ResourceManager.GetString("r1129", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r113() As String
            Get
                Return ResourceManager.GetString("r113", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1130() As String
            Get
                Return ResourceManager.GetString("r1130", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1131() As String
            Get
                Return ResourceManager.GetString("r1131", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1132() As String
            Get
                Return ResourceManager.GetString("r1132", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1133() As String
            Get
                Return ResourceManager.GetString("r1133", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1134() As String
            Get
                Return ResourceManager.GetString("r1134", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1135() As String
            Get
                Return ResourceManager.GetString("r1135", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1136() As String
            Get
                Return ResourceManager.GetString("r1136", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1137() As String
            Get
                Return ResourceManager.GetString("r1137", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1138() As String
            Get
                Return ResourceManager.GetString("r1138", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1139() As String
            Get
                Return ResourceManager.GetString("r1139", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r114() As String
            Get
                Return ResourceManager.GetString("r114", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1140() As String
            Get
                Return ResourceManager.GetString("r1140", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1141() As String
            Get
                Return ResourceManager.GetString("r1141", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1142() As String
            Get
                Return ResourceManager.GetString("r1142", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1143() As String
            Get
                Return ResourceManager.GetString("r1143", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1144() As String
            Get
                Return ResourceManager.GetString("r1144", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1145() As String
            Get
                Return ResourceManager.GetString("r1145", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1146() As String
            Get
                Return ResourceManager.GetString("r1146", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1147() As String
            Get
                Return ResourceManager.GetString("r1147", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1148() As String
            Get
                Return ResourceManager.GetString("r1148", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1149() As String
            Get
                Return ResourceManager.GetString("r1149", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r115() As String
            Get
                Return ResourceManager.GetString("r115", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1150() As String
            Get
                Return ResourceManager.GetString("r1150", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1151() As String
            Get
                Return ResourceManager.GetString("r1151", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1152() As String
            Get
                Return ResourceManager.GetString("r1152", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1153() As String
            Get
                Return ResourceManager.GetString("r1153", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1154() As String
            Get
                Return ResourceManager.GetString("r1154", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1155() As String
            Get
                Return ResourceManager.GetString("r1155", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1156() As String
            Get
                Return ResourceManager.GetString("r1156", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r116() As String
            Get
                Return ResourceManager.GetString("r116", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r117() As String
            Get
                Return ResourceManager.GetString("r117", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r118() As String
            Get
                Return ResourceManager.GetString("r118", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r119() As String
            Get
                Return ResourceManager.GetString("r119", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r12() As String
            Get
                Return ResourceManager.GetString("r12", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r120() As String
            Get
                Return ResourceManager.GetString("r120", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1200() As String
            Get
                Return ResourceManager.GetString("r1200", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1201() As String
            Get
                Return ResourceManager.GetString("r1201", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1202() As String
            Get
                Return ResourceManager.GetString("r1202", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1203() As String
            Get
                Return ResourceManager.GetString("r1203", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1204() As String
            Get
                Return ResourceManager.GetString("r1204", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1205() As String
            Get
                Return ResourceManager.GetString("r1205", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1206() As String
            Get
                Return ResourceManager.GetString("r1206", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1207() As String
            Get
                Return ResourceManager.GetString("r1207", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1208() As String
            Get
                Return ResourceManager.GetString("r1208", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1209() As String
            Get
                Return ResourceManager.GetString("r1209", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r121() As String
            Get
                Return ResourceManager.GetString("r121", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1210() As String
            Get
                Return ResourceManager.GetString("r1210", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1211() As String
            Get
                Return ResourceManager.GetString("r1211", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1212() As String
            Get
                Return ResourceManager.GetString("r1212", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1213() As String
            Get
                Return ResourceManager.GetString("r1213", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1214() As String
            Get
                Return ResourceManager.GetString("r1214", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1215() As String
            Get
                Return ResourceManager.GetString("r1215", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1216() As String
            Get
                Return ResourceManager.GetString("r1216", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1217() As String
            Get
                Return ResourceManager.GetString("r1217", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1218() As String
            Get
                Return ResourceManager.GetString("r1218", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1219() As String
            Get
                Return ResourceManager.GetString("r1219", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r122() As String
            Get
                Return ResourceManager.GetString("r122", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1220() As String
            Get
                Return ResourceManager.GetString("r1220", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1221() As String
            Get
                Return ResourceManager.GetString("r1221", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1222() As String
            Get
                Return ResourceManager.GetString("r1222", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1223() As String
            Get
                Return ResourceManager.GetString("r1223", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1224() As String
            Get
                Return ResourceManager.GetString("r1224", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1225() As String
            Get
                Return ResourceManager.GetString("r1225", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1226() As String
            Get
                Return ResourceManager.GetString("r1226", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1227() As String
            Get
                Return ResourceManager.GetString("r1227", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1228() As String
            Get
                Return ResourceManager.GetString("r1228", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1229() As String
            Get
                Return ResourceManager.GetString("r1229", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r123() As String
            Get
                Return ResourceManager.GetString("r123", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1230() As String
            Get
                Return ResourceManager.GetString("r1230", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1231() As String
            Get
                Return ResourceManager.GetString("r1231", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1232() As String
            Get
                Return ResourceManager.GetString("r1232", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1233() As String
            Get
                Return ResourceManager.GetString("r1233", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1234() As String
            Get
                Return ResourceManager.GetString("r1234", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1235() As String
            Get
                Return ResourceManager.GetString("r1235", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1236() As String
            Get
                Return ResourceManager.GetString("r1236", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1237() As String
            Get
                Return ResourceManager.GetString("r1237", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1238() As String
            Get
                Return ResourceManager.GetString("r1238", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1239() As String
            Get
                Return ResourceManager.GetString("r1239", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r124() As String
            Get
                Return ResourceManager.GetString("r124", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1240() As String
            Get
                Return ResourceManager.GetString("r1240", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1241() As String
            Get
                Return ResourceManager.GetString("r1241", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1242() As String
            Get
                Return ResourceManager.GetString("r1242", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1243() As String
            Get
                Return ResourceManager.GetString("r1243", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1244() As String
            Get
                Return ResourceManager.GetString("r1244", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1245() As String
            Get
                Return ResourceManager.GetString("r1245", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1246() As String
            Get
                Return ResourceManager.GetString("r1246", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1247() As String
            Get
                Return ResourceManager.GetString("r1247", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1248() As String
            Get
                Return ResourceManager.GetString("r1248", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1249() As String
            Get
                Return ResourceManager.GetString("r1249", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r125() As String
            Get
                Return ResourceManager.GetString("r125", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1250() As String
            Get
                Return ResourceManager.GetString("r1250", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1251() As String
            Get
                Return ResourceManager.GetString("r1251", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1252() As String
            Get
                Return ResourceManager.GetString("r1252", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1253() As String
            Get
                Return ResourceManager.GetString("r1253", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1254() As String
            Get
                Return ResourceManager.GetString("r1254", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1255() As String
            Get
                Return ResourceManager.GetString("r1255", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1256() As String
            Get
                Return ResourceManager.GetString("r1256", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1257() As String
            Get
                Return ResourceManager.GetString("r1257", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1258() As String
            Get
                Return ResourceManager.GetString("r1258", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1259() As String
            Get
                Return ResourceManager.GetString("r1259", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r126() As String
            Get
                Return ResourceManager.GetString("r126", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1260() As String
            Get
                Return ResourceManager.GetString("r1260", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1261() As String
            Get
                Return ResourceManager.GetString("r1261", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1262() As String
            Get
                Return ResourceManager.GetString("r1262", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1263() As String
            Get
                Return ResourceManager.GetString("r1263", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1264() As String
            Get
                Return ResourceManager.GetString("r1264", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1265() As String
            Get
                Return ResourceManager.GetString("r1265", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1266() As String
            Get
                Return ResourceManager.GetString("r1266", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1267() As String
            Get
                Return ResourceManager.GetString("r1267", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1268() As String
            Get
                Return ResourceManager.GetString("r1268", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1269() As String
            Get
                Return ResourceManager.GetString("r1269", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r127() As String
            Get
                Return ResourceManager.GetString("r127", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1270() As String
            Get
                Return ResourceManager.GetString("r1270", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1271() As String
            Get
                Return ResourceManager.GetString("r1271", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1272() As String
            Get
                Return ResourceManager.GetString("r1272", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1273() As String
            Get
                Return ResourceManager.GetString("r1273", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1274() As String
            Get
                Return ResourceManager.GetString("r1274", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1275() As String
            Get
                Return ResourceManager.GetString("r1275", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1276() As String
            Get
                Return ResourceManager.GetString("r1276", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1277() As String
            Get
                Return ResourceManager.GetString("r1277", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1278() As String
            Get
                Return ResourceManager.GetString("r1278", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1279() As String
            Get
                Return ResourceManager.GetString("r1279", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r128() As String
            Get
                Return ResourceManager.GetString("r128", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1280() As String
            Get
                Return ResourceManager.GetString("r1280", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1281() As String
            Get
                Return ResourceManager.GetString("r1281", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1282() As String
            Get
                Return ResourceManager.GetString("r1282", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1283() As String
            Get
                Return ResourceManager.GetString("r1283", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1284() As String
            Get
                Return ResourceManager.GetString("r1284", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1285() As String
            Get
                Return ResourceManager.GetString("r1285", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1286() As String
            Get
                Return ResourceManager.GetString("r1286", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1287() As String
            Get
                Return ResourceManager.GetString("r1287", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1288() As String
            Get
                Return ResourceManager.GetString("r1288", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1289() As String
            Get
                Return ResourceManager.GetString("r1289", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r129() As String
            Get
                Return ResourceManager.GetString("r129", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1290() As String
            Get
                Return ResourceManager.GetString("r1290", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1291() As String
            Get
                Return ResourceManager.GetString("r1291", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1292() As String
            Get
                Return ResourceManager.GetString("r1292", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1293() As String
            Get
                Return ResourceManager.GetString("r1293", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1294() As String
            Get
                Return ResourceManager.GetString("r1294", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r13() As String
            Get
                Return ResourceManager.GetString("r13", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r130() As String
            Get
                Return ResourceManager.GetString("r130", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1300() As String
            Get
                Return ResourceManager.GetString("r1300", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1301() As String
            Get
                Return ResourceManager.GetString("r1301", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1302() As String
            Get
                Return ResourceManager.GetString("r1302", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1303() As String
            Get
                Return ResourceManager.GetString("r1303", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1304() As String
            Get
                Return ResourceManager.GetString("r1304", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1305() As String
            Get
                Return ResourceManager.GetString("r1305", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1306() As String
            Get
                Return ResourceManager.GetString("r1306", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1307() As String
            Get
                Return ResourceManager.GetString("r1307", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1308() As String
            Get
                Return ResourceManager.GetString("r1308", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1309() As String
            Get
                Return ResourceManager.GetString("r1309", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r131() As String
            Get
                Return ResourceManager.GetString("r131", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1310() As String
            Get
                Return ResourceManager.GetString("r1310", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1311() As String
            Get
                Return ResourceManager.GetString("r1311", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1312() As String
            Get
                Return ResourceManager.GetString("r1312", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1313() As String
            Get
                Return ResourceManager.GetString("r1313", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1314() As String
            Get
                Return ResourceManager.GetString("r1314", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1315() As String
            Get
                Return ResourceManager.GetString("r1315", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1316() As String
            Get
                Return ResourceManager.GetString("r1316", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1317() As String
            Get
                Return ResourceManager.GetString("r1317", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1318() As String
            Get
                Return ResourceManager.GetString("r1318", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1319() As String
            Get
                Return ResourceManager.GetString("r1319", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r132() As String
            Get
                Return ResourceManager.GetString("r132", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1320() As String
            Get
                Return ResourceManager.GetString("r1320", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1321() As String
            Get
                Return ResourceManager.GetString("r1321", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1322() As String
            Get
                Return ResourceManager.GetString("r1322", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1323() As String
            Get
                Return ResourceManager.GetString("r1323", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1324() As String
            Get
                Return ResourceManager.GetString("r1324", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1325() As String
            Get
                Return ResourceManager.GetString("r1325", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1326() As String
            Get
                Return ResourceManager.GetString("r1326", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1327() As String
            Get
                Return ResourceManager.GetString("r1327", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1328() As String
            Get
                Return ResourceManager.GetString("r1328", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1329() As String
            Get
                Return ResourceManager.GetString("r1329", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r133() As String
            Get
                Return ResourceManager.GetString("r133", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1330() As String
            Get
                Return ResourceManager.GetString("r1330", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1331() As String
            Get
                Return ResourceManager.GetString("r1331", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1332() As String
            Get
                Return ResourceManager.GetString("r1332", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1333() As String
            Get
                Return ResourceManager.GetString("r1333", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1334() As String
            Get
                Return ResourceManager.GetString("r1334", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1335() As String
            Get
                Return ResourceManager.GetString("r1335", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1336() As String
            Get
                Return ResourceManager.GetString("r1336", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1337() As String
            Get
                Return ResourceManager.GetString("r1337", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1338() As String
            Get
                Return ResourceManager.GetString("r1338", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1339() As String
            Get
                Return ResourceManager.GetString("r1339", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r134() As String
            Get
                Return ResourceManager.GetString("r134", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1340() As String
            Get
                Return ResourceManager.GetString("r1340", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1341() As String
            Get
                Return ResourceManager.GetString("r1341", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1342() As String
            Get
                Return ResourceManager.GetString("r1342", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1343() As String
            Get
                Return ResourceManager.GetString("r1343", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1344() As String
            Get
                Return ResourceManager.GetString("r1344", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1345() As String
            Get
                Return ResourceManager.GetString("r1345", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1346() As String
            Get
                Return ResourceManager.GetString("r1346", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1347() As String
            Get
                Return ResourceManager.GetString("r1347", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1348() As String
            Get
                Return ResourceManager.GetString("r1348", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1349() As String
            Get
                Return ResourceManager.GetString("r1349", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r135() As String
            Get
                Return ResourceManager.GetString("r135", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1350() As String
            Get
                Return ResourceManager.GetString("r1350", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1351() As String
            Get
                Return ResourceManager.GetString("r1351", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1352() As String
            Get
                Return ResourceManager.GetString("r1352", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1353() As String
            Get
                Return ResourceManager.GetString("r1353", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1354() As String
            Get
                Return ResourceManager.GetString("r1354", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1355() As String
            Get
                Return ResourceManager.GetString("r1355", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1356() As String
            Get
                Return ResourceManager.GetString("r1356", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1357() As String
            Get
                Return ResourceManager.GetString("r1357", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1358() As String
            Get
                Return ResourceManager.GetString("r1358", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1359() As String
            Get
                Return ResourceManager.GetString("r1359", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r136() As String
            Get
                Return ResourceManager.GetString("r136", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1360() As String
            Get
                Return ResourceManager.GetString("r1360", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1361() As String
            Get
                Return ResourceManager.GetString("r1361", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1362() As String
            Get
                Return ResourceManager.GetString("r1362", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1363() As String
            Get
                Return ResourceManager.GetString("r1363", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1364() As String
            Get
                Return ResourceManager.GetString("r1364", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1365() As String
            Get
                Return ResourceManager.GetString("r1365", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1366() As String
            Get
                Return ResourceManager.GetString("r1366", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1367() As String
            Get
                Return ResourceManager.GetString("r1367", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1368() As String
            Get
                Return ResourceManager.GetString("r1368", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1369() As String
            Get
                Return ResourceManager.GetString("r1369", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r137() As String
            Get
                Return ResourceManager.GetString("r137", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1370() As String
            Get
                Return ResourceManager.GetString("r1370", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1371() As String
            Get
                Return ResourceManager.GetString("r1371", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1372() As String
            Get
                Return ResourceManager.GetString("r1372", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1373() As String
            Get
                Return ResourceManager.GetString("r1373", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1374() As String
            Get
                Return ResourceManager.GetString("r1374", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1375() As String
            Get
                Return ResourceManager.GetString("r1375", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1376() As String
            Get
                Return ResourceManager.GetString("r1376", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1377() As String
            Get
                Return ResourceManager.GetString("r1377", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1378() As String
            Get
                Return ResourceManager.GetString("r1378", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1379() As String
            Get
                Return ResourceManager.GetString("r1379", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r138() As String
            Get
                Return ResourceManager.GetString("r138", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1380() As String
            Get
                Return ResourceManager.GetString("r1380", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1381() As String
            Get
                Return ResourceManager.GetString("r1381", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1382() As String
            Get
                Return ResourceManager.GetString("r1382", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1383() As String
            Get
                Return ResourceManager.GetString("r1383", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1384() As String
            Get
                Return ResourceManager.GetString("r1384", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1385() As String
            Get
                Return ResourceManager.GetString("r1385", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1386() As String
            Get
                Return ResourceManager.GetString("r1386", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1387() As String
            Get
                Return ResourceManager.GetString("r1387", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1388() As String
            Get
                Return ResourceManager.GetString("r1388", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1389() As String
            Get
                Return ResourceManager.GetString("r1389", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r139() As String
            Get
                Return ResourceManager.GetString("r139", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1390() As String
            Get
                Return ResourceManager.GetString("r1390", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1391() As String
            Get
                Return ResourceManager.GetString("r1391", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1392() As String
            Get
                Return ResourceManager.GetString("r1392", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1393() As String
            Get
                Return ResourceManager.GetString("r1393", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1394() As String
            Get
                Return ResourceManager.GetString("r1394", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1395() As String
            Get
                Return ResourceManager.GetString("r1395", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1396() As String
            Get
                Return ResourceManager.GetString("r1396", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1397() As String
            Get
                Return ResourceManager.GetString("r1397", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1398() As String
            Get
                Return ResourceManager.GetString("r1398", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1399() As String
            Get
                Return ResourceManager.GetString("r1399", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r14() As String
            Get
                Return ResourceManager.GetString("r14", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r140() As String
            Get
                Return ResourceManager.GetString("r140", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1400() As String
            Get
                Return ResourceManager.GetString("r1400", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1401() As String
            Get
                Return ResourceManager.GetString("r1401", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1402() As String
            Get
                Return ResourceManager.GetString("r1402", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1403() As String
            Get
                Return ResourceManager.GetString("r1403", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1404() As String
            Get
                Return ResourceManager.GetString("r1404", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1405() As String
            Get
                Return ResourceManager.GetString("r1405", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1406() As String
            Get
                Return ResourceManager.GetString("r1406", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1407() As String
            Get
                Return ResourceManager.GetString("r1407", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1408() As String
            Get
                Return ResourceManager.GetString("r1408", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1409() As String
            Get
                Return ResourceManager.GetString("r1409", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r141() As String
            Get
                Return ResourceManager.GetString("r141", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1410() As String
            Get
                Return ResourceManager.GetString("r1410", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1411() As String
            Get
                Return ResourceManager.GetString("r1411", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1412() As String
            Get
                Return ResourceManager.GetString("r1412", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1413() As String
            Get
                Return ResourceManager.GetString("r1413", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1414() As String
            Get
                Return ResourceManager.GetString("r1414", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1415() As String
            Get
                Return ResourceManager.GetString("r1415", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1416() As String
            Get
                Return ResourceManager.GetString("r1416", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1417() As String
            Get
                Return ResourceManager.GetString("r1417", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1418() As String
            Get
                Return ResourceManager.GetString("r1418", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1419() As String
            Get
                Return ResourceManager.GetString("r1419", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r142() As String
            Get
                Return ResourceManager.GetString("r142", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1420() As String
            Get
                Return ResourceManager.GetString("r1420", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1421() As String
            Get
                Return ResourceManager.GetString("r1421", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1422() As String
            Get
                Return ResourceManager.GetString("r1422", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1423() As String
            Get
                Return ResourceManager.GetString("r1423", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1424() As String
            Get
                Return ResourceManager.GetString("r1424", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r143() As String
            Get
                Return ResourceManager.GetString("r143", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r144() As String
            Get
                Return ResourceManager.GetString("r144", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r145() As String
            Get
                Return ResourceManager.GetString("r145", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r146() As String
            Get
                Return ResourceManager.GetString("r146", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r147() As String
            Get
                Return ResourceManager.GetString("r147", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r148() As String
            Get
                Return ResourceManager.GetString("r148", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r149() As String
            Get
                Return ResourceManager.GetString("r149", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r15() As String
            Get
                Return ResourceManager.GetString("r15", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r150() As String
            Get
                Return ResourceManager.GetString("r150", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1500() As String
            Get
                Return ResourceManager.GetString("r1500", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1501() As String
            Get
                Return ResourceManager.GetString("r1501", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1502() As String
            Get
                Return ResourceManager.GetString("r1502", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1503() As String
            Get
                Return ResourceManager.GetString("r1503", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1504() As String
            Get
                Return ResourceManager.GetString("r1504", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1505() As String
            Get
                Return ResourceManager.GetString("r1505", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1506() As String
            Get
                Return ResourceManager.GetString("r1506", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1507() As String
            Get
                Return ResourceManager.GetString("r1507", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1508() As String
            Get
                Return ResourceManager.GetString("r1508", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1509() As String
            Get
                Return ResourceManager.GetString("r1509", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r151() As String
            Get
                Return ResourceManager.GetString("r151", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1510() As String
            Get
                Return ResourceManager.GetString("r1510", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1511() As String
            Get
                Return ResourceManager.GetString("r1511", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1512() As String
            Get
                Return ResourceManager.GetString("r1512", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1513() As String
            Get
                Return ResourceManager.GetString("r1513", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1514() As String
            Get
                Return ResourceManager.GetString("r1514", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1515() As String
            Get
                Return ResourceManager.GetString("r1515", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1516() As String
            Get
                Return ResourceManager.GetString("r1516", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1517() As String
            Get
                Return ResourceManager.GetString("r1517", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1518() As String
            Get
                Return ResourceManager.GetString("r1518", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1519() As String
            Get
                Return ResourceManager.GetString("r1519", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r152() As String
            Get
                Return ResourceManager.GetString("r152", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1520() As String
            Get
                Return ResourceManager.GetString("r1520", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1521() As String
            Get
                Return ResourceManager.GetString("r1521", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1522() As String
            Get
                Return ResourceManager.GetString("r1522", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1523() As String
            Get
                Return ResourceManager.GetString("r1523", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1524() As String
            Get
                Return ResourceManager.GetString("r1524", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1525() As String
            Get
                Return ResourceManager.GetString("r1525", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1526() As String
            Get
                Return ResourceManager.GetString("r1526", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1527() As String
            Get
                Return ResourceManager.GetString("r1527", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1528() As String
            Get
                Return ResourceManager.GetString("r1528", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1529() As String
            Get
                Return ResourceManager.GetString("r1529", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r153() As String
            Get
                Return ResourceManager.GetString("r153", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1530() As String
            Get
                Return ResourceManager.GetString("r1530", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1531() As String
            Get
                Return ResourceManager.GetString("r1531", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1532() As String
            Get
                Return ResourceManager.GetString("r1532", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1533() As String
            Get
                Return ResourceManager.GetString("r1533", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1534() As String
            Get
                Return ResourceManager.GetString("r1534", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1535() As String
            Get
                Return ResourceManager.GetString("r1535", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1536() As String
            Get
                Return ResourceManager.GetString("r1536", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1537() As String
            Get
                Return ResourceManager.GetString("r1537", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1538() As String
            Get
                Return ResourceManager.GetString("r1538", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1539() As String
            Get
                Return ResourceManager.GetString("r1539", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r154() As String
            Get
                Return ResourceManager.GetString("r154", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1540() As String
            Get
                Return ResourceManager.GetString("r1540", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1541() As String
            Get
                Return ResourceManager.GetString("r1541", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1542() As String
            Get
                Return ResourceManager.GetString("r1542", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1543() As String
            Get
                Return ResourceManager.GetString("r1543", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1544() As String
            Get
                Return ResourceManager.GetString("r1544", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1545() As String
            Get
                Return ResourceManager.GetString("r1545", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1546() As String
            Get
                Return ResourceManager.GetString("r1546", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1547() As String
            Get
                Return ResourceManager.GetString("r1547", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1548() As String
            Get
                Return ResourceManager.GetString("r1548", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1549() As String
            Get
                Return ResourceManager.GetString("r1549", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r155() As String
            Get
                Return ResourceManager.GetString("r155", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1550() As String
            Get
                Return ResourceManager.GetString("r1550", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1551() As String
            Get
                Return ResourceManager.GetString("r1551", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1552() As String
            Get
                Return ResourceManager.GetString("r1552", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1553() As String
            Get
                Return ResourceManager.GetString("r1553", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1554() As String
            Get
                Return ResourceManager.GetString("r1554", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1555() As String
            Get
                Return ResourceManager.GetString("r1555", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1556() As String
            Get
                Return ResourceManager.GetString("r1556", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1557() As String
            Get
                Return ResourceManager.GetString("r1557", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1558() As String
            Get
                Return ResourceManager.GetString("r1558", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1559() As String
            Get
                Return ResourceManager.GetString("r1559", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r156() As String
            Get
                Return ResourceManager.GetString("r156", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1560() As String
            Get
                Return ResourceManager.GetString("r1560", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1561() As String
            Get
                Return ResourceManager.GetString("r1561", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1562() As String
            Get
                Return ResourceManager.GetString("r1562", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1563() As String
            Get
                Return ResourceManager.GetString("r1563", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1564() As String
            Get
                Return ResourceManager.GetString("r1564", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1565() As String
            Get
                Return ResourceManager.GetString("r1565", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1566() As String
            Get
                Return ResourceManager.GetString("r1566", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1567() As String
            Get
                Return ResourceManager.GetString("r1567", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1568() As String
            Get
                Return ResourceManager.GetString("r1568", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1569() As String
            Get
                Return ResourceManager.GetString("r1569", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r157() As String
            Get
                Return ResourceManager.GetString("r157", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1570() As String
            Get
                Return ResourceManager.GetString("r1570", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1571() As String
            Get
                Return ResourceManager.GetString("r1571", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1572() As String
            Get
                Return ResourceManager.GetString("r1572", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1573() As String
            Get
                Return ResourceManager.GetString("r1573", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1574() As String
            Get
                Return ResourceManager.GetString("r1574", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1575() As String
            Get
                Return ResourceManager.GetString("r1575", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1576() As String
            Get
                Return ResourceManager.GetString("r1576", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1577() As String
            Get
                Return ResourceManager.GetString("r1577", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1578() As String
            Get
                Return ResourceManager.GetString("r1578", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1579() As String
            Get
                Return ResourceManager.GetString("r1579", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r158() As String
            Get
                Return ResourceManager.GetString("r158", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1580() As String
            Get
                Return ResourceManager.GetString("r1580", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1581() As String
            Get
                Return ResourceManager.GetString("r1581", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1582() As String
            Get
                Return ResourceManager.GetString("r1582", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1583() As String
            Get
                Return ResourceManager.GetString("r1583", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1584() As String
            Get
                Return ResourceManager.GetString("r1584", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1585() As String
            Get
                Return ResourceManager.GetString("r1585", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1586() As String
            Get
                Return ResourceManager.GetString("r1586", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1587() As String
            Get
                Return ResourceManager.GetString("r1587", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1588() As String
            Get
                Return ResourceManager.GetString("r1588", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1589() As String
            Get
                Return ResourceManager.GetString("r1589", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r159() As String
            Get
                Return ResourceManager.GetString("r159", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1590() As String
            Get
                Return ResourceManager.GetString("r1590", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1591() As String
            Get
                Return ResourceManager.GetString("r1591", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1592() As String
            Get
                Return ResourceManager.GetString("r1592", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1593() As String
            Get
                Return ResourceManager.GetString("r1593", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1594() As String
            Get
                Return ResourceManager.GetString("r1594", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1595() As String
            Get
                Return ResourceManager.GetString("r1595", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1596() As String
            Get
                Return ResourceManager.GetString("r1596", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1597() As String
            Get
                Return ResourceManager.GetString("r1597", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1598() As String
            Get
                Return ResourceManager.GetString("r1598", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1599() As String
            Get
                Return ResourceManager.GetString("r1599", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r16() As String
            Get
                Return ResourceManager.GetString("r16", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r160() As String
            Get
                Return ResourceManager.GetString("r160", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1600() As String
            Get
                Return ResourceManager.GetString("r1600", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1601() As String
            Get
                Return ResourceManager.GetString("r1601", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1602() As String
            Get
                Return ResourceManager.GetString("r1602", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1603() As String
            Get
                Return ResourceManager.GetString("r1603", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r161() As String
            Get
                Return ResourceManager.GetString("r161", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r162() As String
            Get
                Return ResourceManager.GetString("r162", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r163() As String
            Get
                Return ResourceManager.GetString("r163", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r164() As String
            Get
                Return ResourceManager.GetString("r164", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r165() As String
            Get
                Return ResourceManager.GetString("r165", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1650() As String
            Get
                Return ResourceManager.GetString("r1650", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1651() As String
            Get
                Return ResourceManager.GetString("r1651", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1652() As String
            Get
                Return ResourceManager.GetString("r1652", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1653() As String
            Get
                Return ResourceManager.GetString("r1653", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1654() As String
            Get
                Return ResourceManager.GetString("r1654", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1655() As String
            Get
                Return ResourceManager.GetString("r1655", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1656() As String
            Get
                Return ResourceManager.GetString("r1656", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1657() As String
            Get
                Return ResourceManager.GetString("r1657", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1658() As String
            Get
                Return ResourceManager.GetString("r1658", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1659() As String
            Get
                Return ResourceManager.GetString("r1659", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r166() As String
            Get
                Return ResourceManager.GetString("r166", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1660() As String
            Get
                Return ResourceManager.GetString("r1660", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1661() As String
            Get
                Return ResourceManager.GetString("r1661", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1662() As String
            Get
                Return ResourceManager.GetString("r1662", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1663() As String
            Get
                Return ResourceManager.GetString("r1663", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1664() As String
            Get
                Return ResourceManager.GetString("r1664", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1665() As String
            Get
                Return ResourceManager.GetString("r1665", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1666() As String
            Get
                Return ResourceManager.GetString("r1666", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1667() As String
            Get
                Return ResourceManager.GetString("r1667", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1668() As String
            Get
                Return ResourceManager.GetString("r1668", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1669() As String
            Get
                Return ResourceManager.GetString("r1669", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r167() As String
            Get
                Return ResourceManager.GetString("r167", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1670() As String
            Get
                Return ResourceManager.GetString("r1670", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1671() As String
            Get
                Return ResourceManager.GetString("r1671", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1672() As String
            Get
                Return ResourceManager.GetString("r1672", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1673() As String
            Get
                Return ResourceManager.GetString("r1673", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1674() As String
            Get
                Return ResourceManager.GetString("r1674", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1675() As String
            Get
                Return ResourceManager.GetString("r1675", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1676() As String
            Get
                Return ResourceManager.GetString("r1676", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1677() As String
            Get
                Return ResourceManager.GetString("r1677", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1678() As String
            Get
                Return ResourceManager.GetString("r1678", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1679() As String
            Get
                Return ResourceManager.GetString("r1679", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r168() As String
            Get
                Return ResourceManager.GetString("r168", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1680() As String
            Get
                Return ResourceManager.GetString("r1680", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1681() As String
            Get
                Return ResourceManager.GetString("r1681", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1682() As String
            Get
                Return ResourceManager.GetString("r1682", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1683() As String
            Get
                Return ResourceManager.GetString("r1683", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1684() As String
            Get
                Return ResourceManager.GetString("r1684", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1685() As String
            Get
                Return ResourceManager.GetString("r1685", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1686() As String
            Get
                Return ResourceManager.GetString("r1686", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1687() As String
            Get
                Return ResourceManager.GetString("r1687", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1688() As String
            Get
                Return ResourceManager.GetString("r1688", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1689() As String
            Get
                Return ResourceManager.GetString("r1689", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r169() As String
            Get
                Return ResourceManager.GetString("r169", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1690() As String
            Get
                Return ResourceManager.GetString("r1690", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1691() As String
            Get
                Return ResourceManager.GetString("r1691", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1692() As String
            Get
                Return ResourceManager.GetString("r1692", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1693() As String
            Get
                Return ResourceManager.GetString("r1693", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1694() As String
            Get
                Return ResourceManager.GetString("r1694", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1695() As String
            Get
                Return ResourceManager.GetString("r1695", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1696() As String
            Get
                Return ResourceManager.GetString("r1696", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1697() As String
            Get
                Return ResourceManager.GetString("r1697", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1698() As String
            Get
                Return ResourceManager.GetString("r1698", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1699() As String
            Get
                Return ResourceManager.GetString("r1699", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r17() As String
            Get
                Return ResourceManager.GetString("r17", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r170() As String
            Get
                Return ResourceManager.GetString("r170", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1700() As String
            Get
                Return ResourceManager.GetString("r1700", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1701() As String
            Get
                Return ResourceManager.GetString("r1701", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1702() As String
            Get
                Return ResourceManager.GetString("r1702", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1703() As String
            Get
                Return ResourceManager.GetString("r1703", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1704() As String
            Get
                Return ResourceManager.GetString("r1704", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1705() As String
            Get
                Return ResourceManager.GetString("r1705", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1706() As String
            Get
                Return ResourceManager.GetString("r1706", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1707() As String
            Get
                Return ResourceManager.GetString("r1707", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1708() As String
            Get
                Return ResourceManager.GetString("r1708", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1709() As String
            Get
                Return ResourceManager.GetString("r1709", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r171() As String
            Get
                Return ResourceManager.GetString("r171", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1710() As String
            Get
                Return ResourceManager.GetString("r1710", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1711() As String
            Get
                Return ResourceManager.GetString("r1711", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1712() As String
            Get
                Return ResourceManager.GetString("r1712", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1713() As String
            Get
                Return ResourceManager.GetString("r1713", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1714() As String
            Get
                Return ResourceManager.GetString("r1714", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1715() As String
            Get
                Return ResourceManager.GetString("r1715", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1716() As String
            Get
                Return ResourceManager.GetString("r1716", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1717() As String
            Get
                Return ResourceManager.GetString("r1717", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1718() As String
            Get
                Return ResourceManager.GetString("r1718", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1719() As String
            Get
                Return ResourceManager.GetString("r1719", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r172() As String
            Get
                Return ResourceManager.GetString("r172", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1720() As String
            Get
                Return ResourceManager.GetString("r1720", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1721() As String
            Get
                Return ResourceManager.GetString("r1721", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1722() As String
            Get
                Return ResourceManager.GetString("r1722", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1723() As String
            Get
                Return ResourceManager.GetString("r1723", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1724() As String
            Get
                Return ResourceManager.GetString("r1724", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1725() As String
            Get
                Return ResourceManager.GetString("r1725", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1726() As String
            Get
                Return ResourceManager.GetString("r1726", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1727() As String
            Get
                Return ResourceManager.GetString("r1727", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1728() As String
            Get
                Return ResourceManager.GetString("r1728", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1729() As String
            Get
                Return ResourceManager.GetString("r1729", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r173() As String
            Get
                Return ResourceManager.GetString("r173", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1730() As String
            Get
                Return ResourceManager.GetString("r1730", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1731() As String
            Get
                Return ResourceManager.GetString("r1731", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1732() As String
            Get
                Return ResourceManager.GetString("r1732", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1733() As String
            Get
                Return ResourceManager.GetString("r1733", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1734() As String
            Get
                Return ResourceManager.GetString("r1734", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1735() As String
            Get
                Return ResourceManager.GetString("r1735", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1736() As String
            Get
                Return ResourceManager.GetString("r1736", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1737() As String
            Get
                Return ResourceManager.GetString("r1737", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1738() As String
            Get
                Return ResourceManager.GetString("r1738", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1739() As String
            Get
                Return ResourceManager.GetString("r1739", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r174() As String
            Get
                Return ResourceManager.GetString("r174", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1740() As String
            Get
                Return ResourceManager.GetString("r1740", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1741() As String
            Get
                Return ResourceManager.GetString("r1741", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1742() As String
            Get
                Return ResourceManager.GetString("r1742", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1743() As String
            Get
                Return ResourceManager.GetString("r1743", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1744() As String
            Get
                Return ResourceManager.GetString("r1744", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1745() As String
            Get
                Return ResourceManager.GetString("r1745", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1746() As String
            Get
                Return ResourceManager.GetString("r1746", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1747() As String
            Get
                Return ResourceManager.GetString("r1747", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1748() As String
            Get
                Return ResourceManager.GetString("r1748", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1749() As String
            Get
                Return ResourceManager.GetString("r1749", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r175() As String
            Get
                Return ResourceManager.GetString("r175", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1750() As String
            Get
                Return ResourceManager.GetString("r1750", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1751() As String
            Get
                Return ResourceManager.GetString("r1751", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1752() As String
            Get
                Return ResourceManager.GetString("r1752", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1753() As String
            Get
                Return ResourceManager.GetString("r1753", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1754() As String
            Get
                Return ResourceManager.GetString("r1754", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1755() As String
            Get
                Return ResourceManager.GetString("r1755", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1756() As String
            Get
                Return ResourceManager.GetString("r1756", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1757() As String
            Get
                Return ResourceManager.GetString("r1757", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1758() As String
            Get
                Return ResourceManager.GetString("r1758", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1759() As String
            Get
                Return ResourceManager.GetString("r1759", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r176() As String
            Get
                Return ResourceManager.GetString("r176", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1760() As String
            Get
                Return ResourceManager.GetString("r1760", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1761() As String
            Get
                Return ResourceManager.GetString("r1761", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1762() As String
            Get
                Return ResourceManager.GetString("r1762", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1763() As String
            Get
                Return ResourceManager.GetString("r1763", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1764() As String
            Get
                Return ResourceManager.GetString("r1764", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1765() As String
            Get
                Return ResourceManager.GetString("r1765", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1766() As String
            Get
                Return ResourceManager.GetString("r1766", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1767() As String
            Get
                Return ResourceManager.GetString("r1767", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1768() As String
            Get
                Return ResourceManager.GetString("r1768", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1769() As String
            Get
                Return ResourceManager.GetString("r1769", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r177() As String
            Get
                Return ResourceManager.GetString("r177", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1770() As String
            Get
                Return ResourceManager.GetString("r1770", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1771() As String
            Get
                Return ResourceManager.GetString("r1771", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1772() As String
            Get
                Return ResourceManager.GetString("r1772", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1773() As String
            Get
                Return ResourceManager.GetString("r1773", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1774() As String
            Get
                Return ResourceManager.GetString("r1774", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1775() As String
            Get
                Return ResourceManager.GetString("r1775", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1776() As String
            Get
                Return ResourceManager.GetString("r1776", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1777() As String
            Get
                Return ResourceManager.GetString("r1777", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1778() As String
            Get
                Return ResourceManager.GetString("r1778", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1779() As String
            Get
                Return ResourceManager.GetString("r1779", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r178() As String
            Get
                Return ResourceManager.GetString("r178", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1780() As String
            Get
                Return ResourceManager.GetString("r1780", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1781() As String
            Get
                Return ResourceManager.GetString("r1781", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1782() As String
            Get
                Return ResourceManager.GetString("r1782", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1783() As String
            Get
                Return ResourceManager.GetString("r1783", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1784() As String
            Get
                Return ResourceManager.GetString("r1784", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1785() As String
            Get
                Return ResourceManager.GetString("r1785", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1786() As String
            Get
                Return ResourceManager.GetString("r1786", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1787() As String
            Get
                Return ResourceManager.GetString("r1787", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1788() As String
            Get
                Return ResourceManager.GetString("r1788", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1789() As String
            Get
                Return ResourceManager.GetString("r1789", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r179() As String
            Get
                Return ResourceManager.GetString("r179", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1790() As String
            Get
                Return ResourceManager.GetString("r1790", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1791() As String
            Get
                Return ResourceManager.GetString("r1791", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1792() As String
            Get
                Return ResourceManager.GetString("r1792", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1793() As String
            Get
                Return ResourceManager.GetString("r1793", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1794() As String
            Get
                Return ResourceManager.GetString("r1794", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1795() As String
            Get
                Return ResourceManager.GetString("r1795", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1796() As String
            Get
                Return ResourceManager.GetString("r1796", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1797() As String
            Get
                Return ResourceManager.GetString("r1797", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1798() As String
            Get
                Return ResourceManager.GetString("r1798", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1799() As String
            Get
                Return ResourceManager.GetString("r1799", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r18() As String
            Get
                Return ResourceManager.GetString("r18", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r180() As String
            Get
                Return ResourceManager.GetString("r180", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1800() As String
            Get
                Return ResourceManager.GetString("r1800", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1801() As String
            Get
                Return ResourceManager.GetString("r1801", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1802() As String
            Get
                Return ResourceManager.GetString("r1802", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1803() As String
            Get
                Return ResourceManager.GetString("r1803", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1804() As String
            Get
                Return ResourceManager.GetString("r1804", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1805() As String
            Get
                Return ResourceManager.GetString("r1805", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1806() As String
            Get
                Return ResourceManager.GetString("r1806", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1807() As String
            Get
                Return ResourceManager.GetString("r1807", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1808() As String
            Get
                Return ResourceManager.GetString("r1808", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1809() As String
            Get
                Return ResourceManager.GetString("r1809", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r181() As String
            Get
                Return ResourceManager.GetString("r181", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1810() As String
            Get
                Return ResourceManager.GetString("r1810", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1811() As String
            Get
                Return ResourceManager.GetString("r1811", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1812() As String
            Get
                Return ResourceManager.GetString("r1812", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1813() As String
            Get
                Return ResourceManager.GetString("r1813", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1814() As String
            Get
                Return ResourceManager.GetString("r1814", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1815() As String
            Get
                Return ResourceManager.GetString("r1815", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1816() As String
            Get
                Return ResourceManager.GetString("r1816", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1817() As String
            Get
                Return ResourceManager.GetString("r1817", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1818() As String
            Get
                Return ResourceManager.GetString("r1818", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1819() As String
            Get
                Return ResourceManager.GetString("r1819", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r182() As String
            Get
                Return ResourceManager.GetString("r182", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1820() As String
            Get
                Return ResourceManager.GetString("r1820", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1821() As String
            Get
                Return ResourceManager.GetString("r1821", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1822() As String
            Get
                Return ResourceManager.GetString("r1822", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1823() As String
            Get
                Return ResourceManager.GetString("r1823", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1824() As String
            Get
                Return ResourceManager.GetString("r1824", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1825() As String
            Get
                Return ResourceManager.GetString("r1825", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1826() As String
            Get
                Return ResourceManager.GetString("r1826", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1827() As String
            Get
                Return ResourceManager.GetString("r1827", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1828() As String
            Get
                Return ResourceManager.GetString("r1828", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1829() As String
            Get
                Return ResourceManager.GetString("r1829", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r183() As String
            Get
                Return ResourceManager.GetString("r183", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1830() As String
            Get
                Return ResourceManager.GetString("r1830", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1831() As String
            Get
                Return ResourceManager.GetString("r1831", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1832() As String
            Get
                Return ResourceManager.GetString("r1832", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1833() As String
            Get
                Return ResourceManager.GetString("r1833", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1834() As String
            Get
                Return ResourceManager.GetString("r1834", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1835() As String
            Get
                Return ResourceManager.GetString("r1835", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1836() As String
            Get
                Return ResourceManager.GetString("r1836", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1837() As String
            Get
                Return ResourceManager.GetString("r1837", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1838() As String
            Get
                Return ResourceManager.GetString("r1838", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1839() As String
            Get
                Return ResourceManager.GetString("r1839", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r184() As String
            Get
                Return ResourceManager.GetString("r184", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1840() As String
            Get
                Return ResourceManager.GetString("r1840", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1841() As String
            Get
                Return ResourceManager.GetString("r1841", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1842() As String
            Get
                Return ResourceManager.GetString("r1842", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1843() As String
            Get
                Return ResourceManager.GetString("r1843", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1844() As String
            Get
                Return ResourceManager.GetString("r1844", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1845() As String
            Get
                Return ResourceManager.GetString("r1845", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1846() As String
            Get
                Return ResourceManager.GetString("r1846", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1847() As String
            Get
                Return ResourceManager.GetString("r1847", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1848() As String
            Get
                Return ResourceManager.GetString("r1848", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1849() As String
            Get
                Return ResourceManager.GetString("r1849", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r185() As String
            Get
                Return ResourceManager.GetString("r185", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1850() As String
            Get
                Return ResourceManager.GetString("r1850", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1851() As String
            Get
                Return ResourceManager.GetString("r1851", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1852() As String
            Get
                Return ResourceManager.GetString("r1852", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1853() As String
            Get
                Return ResourceManager.GetString("r1853", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1854() As String
            Get
                Return ResourceManager.GetString("r1854", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1855() As String
            Get
                Return ResourceManager.GetString("r1855", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1856() As String
            Get
                Return ResourceManager.GetString("r1856", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1857() As String
            Get
                Return ResourceManager.GetString("r1857", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1858() As String
            Get
                Return ResourceManager.GetString("r1858", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1859() As String
            Get
                Return ResourceManager.GetString("r1859", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r186() As String
            Get
                Return ResourceManager.GetString("r186", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1860() As String
            Get
                Return ResourceManager.GetString("r1860", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1861() As String
            Get
                Return ResourceManager.GetString("r1861", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1862() As String
            Get
                Return ResourceManager.GetString("r1862", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1863() As String
            Get
                Return ResourceManager.GetString("r1863", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1864() As String
            Get
                Return ResourceManager.GetString("r1864", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1865() As String
            Get
                Return ResourceManager.GetString("r1865", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1866() As String
            Get
                Return ResourceManager.GetString("r1866", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1867() As String
            Get
                Return ResourceManager.GetString("r1867", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1868() As String
            Get
                Return ResourceManager.GetString("r1868", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1869() As String
            Get
                Return ResourceManager.GetString("r1869", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r187() As String
            Get
                Return ResourceManager.GetString("r187", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1870() As String
            Get
                Return ResourceManager.GetString("r1870", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1871() As String
            Get
                Return ResourceManager.GetString("r1871", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1872() As String
            Get
                Return ResourceManager.GetString("r1872", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1873() As String
            Get
                Return ResourceManager.GetString("r1873", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1874() As String
            Get
                Return ResourceManager.GetString("r1874", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1875() As String
            Get
                Return ResourceManager.GetString("r1875", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1876() As String
            Get
                Return ResourceManager.GetString("r1876", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1877() As String
            Get
                Return ResourceManager.GetString("r1877", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1878() As String
            Get
                Return ResourceManager.GetString("r1878", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1879() As String
            Get
                Return ResourceManager.GetString("r1879", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r188() As String
            Get
                Return ResourceManager.GetString("r188", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1880() As String
            Get
                Return ResourceManager.GetString("r1880", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1881() As String
            Get
                Return ResourceManager.GetString("r1881", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1882() As String
            Get
                Return ResourceManager.GetString("r1882", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1883() As String
            Get
                Return ResourceManager.GetString("r1883", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1884() As String
            Get
                Return ResourceManager.GetString("r1884", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1885() As String
            Get
                Return ResourceManager.GetString("r1885", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1886() As String
            Get
                Return ResourceManager.GetString("r1886", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1887() As String
            Get
                Return ResourceManager.GetString("r1887", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1888() As String
            Get
                Return ResourceManager.GetString("r1888", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1889() As String
            Get
                Return ResourceManager.GetString("r1889", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r189() As String
            Get
                Return ResourceManager.GetString("r189", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1890() As String
            Get
                Return ResourceManager.GetString("r1890", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1891() As String
            Get
                Return ResourceManager.GetString("r1891", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1892() As String
            Get
                Return ResourceManager.GetString("r1892", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1893() As String
            Get
                Return ResourceManager.GetString("r1893", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1894() As String
            Get
                Return ResourceManager.GetString("r1894", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1895() As String
            Get
                Return ResourceManager.GetString("r1895", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1896() As String
            Get
                Return ResourceManager.GetString("r1896", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1897() As String
            Get
                Return ResourceManager.GetString("r1897", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1898() As String
            Get
                Return ResourceManager.GetString("r1898", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1899() As String
            Get
                Return ResourceManager.GetString("r1899", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r19() As String
            Get
                Return ResourceManager.GetString("r19", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r190() As String
            Get
                Return ResourceManager.GetString("r190", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1900() As String
            Get
                Return ResourceManager.GetString("r1900", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1901() As String
            Get
                Return ResourceManager.GetString("r1901", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1902() As String
            Get
                Return ResourceManager.GetString("r1902", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1903() As String
            Get
                Return ResourceManager.GetString("r1903", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1904() As String
            Get
                Return ResourceManager.GetString("r1904", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1905() As String
            Get
                Return ResourceManager.GetString("r1905", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1906() As String
            Get
                Return ResourceManager.GetString("r1906", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1907() As String
            Get
                Return ResourceManager.GetString("r1907", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1908() As String
            Get
                Return ResourceManager.GetString("r1908", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1909() As String
            Get
                Return ResourceManager.GetString("r1909", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r191() As String
            Get
                Return ResourceManager.GetString("r191", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1910() As String
            Get
                Return ResourceManager.GetString("r1910", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1911() As String
            Get
                Return ResourceManager.GetString("r1911", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1912() As String
            Get
                Return ResourceManager.GetString("r1912", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1913() As String
            Get
                Return ResourceManager.GetString("r1913", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1914() As String
            Get
                Return ResourceManager.GetString("r1914", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1915() As String
            Get
                Return ResourceManager.GetString("r1915", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1916() As String
            Get
                Return ResourceManager.GetString("r1916", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1917() As String
            Get
                Return ResourceManager.GetString("r1917", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1918() As String
            Get
                Return ResourceManager.GetString("r1918", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1919() As String
            Get
                Return ResourceManager.GetString("r1919", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r192() As String
            Get
                Return ResourceManager.GetString("r192", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1920() As String
            Get
                Return ResourceManager.GetString("r1920", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r1921() As String
            Get
                Return ResourceManager.GetString("r1921", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r193() As String
            Get
                Return ResourceManager.GetString("r193", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r194() As String
            Get
                Return ResourceManager.GetString("r194", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r195() As String
            Get
                Return ResourceManager.GetString("r195", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r196() As String
            Get
                Return ResourceManager.GetString("r196", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r197() As String
            Get
                Return ResourceManager.GetString("r197", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r198() As String
            Get
                Return ResourceManager.GetString("r198", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r199() As String
            Get
                Return ResourceManager.GetString("r199", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r2() As String
            Get
                Return ResourceManager.GetString("r2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r20() As String
            Get
                Return ResourceManager.GetString("r20", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r200() As String
            Get
                Return ResourceManager.GetString("r200", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r2000() As String
            Get
                Return ResourceManager.GetString("r2000", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r2001() As String
            Get
                Return ResourceManager.GetString("r2001", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r2002() As String
            Get
                Return ResourceManager.GetString("r2002", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r201() As String
            Get
                Return ResourceManager.GetString("r201", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r202() As String
            Get
                Return ResourceManager.GetString("r202", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r203() As String
            Get
                Return ResourceManager.GetString("r203", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r204() As String
            Get
                Return ResourceManager.GetString("r204", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r205() As String
            Get
                Return ResourceManager.GetString("r205", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r206() As String
            Get
                Return ResourceManager.GetString("r206", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r207() As String
            Get
                Return ResourceManager.GetString("r207", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r208() As String
            Get
                Return ResourceManager.GetString("r208", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r209() As String
            Get
                Return ResourceManager.GetString("r209", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r21() As String
            Get
                Return ResourceManager.GetString("r21", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r210() As String
            Get
                Return ResourceManager.GetString("r210", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r211() As String
            Get
                Return ResourceManager.GetString("r211", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r212() As String
            Get
                Return ResourceManager.GetString("r212", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r213() As String
            Get
                Return ResourceManager.GetString("r213", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r214() As String
            Get
                Return ResourceManager.GetString("r214", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r215() As String
            Get
                Return ResourceManager.GetString("r215", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r216() As String
            Get
                Return ResourceManager.GetString("r216", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r217() As String
            Get
                Return ResourceManager.GetString("r217", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r218() As String
            Get
                Return ResourceManager.GetString("r218", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r219() As String
            Get
                Return ResourceManager.GetString("r219", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r22() As String
            Get
                Return ResourceManager.GetString("r22", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r220() As String
            Get
                Return ResourceManager.GetString("r220", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r221() As String
            Get
                Return ResourceManager.GetString("r221", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r222() As String
            Get
                Return ResourceManager.GetString("r222", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r223() As String
            Get
                Return ResourceManager.GetString("r223", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r224() As String
            Get
                Return ResourceManager.GetString("r224", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r225() As String
            Get
                Return ResourceManager.GetString("r225", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r226() As String
            Get
                Return ResourceManager.GetString("r226", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r227() As String
            Get
                Return ResourceManager.GetString("r227", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r228() As String
            Get
                Return ResourceManager.GetString("r228", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r229() As String
            Get
                Return ResourceManager.GetString("r229", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r23() As String
            Get
                Return ResourceManager.GetString("r23", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r230() As String
            Get
                Return ResourceManager.GetString("r230", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r231() As String
            Get
                Return ResourceManager.GetString("r231", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r232() As String
            Get
                Return ResourceManager.GetString("r232", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r233() As String
            Get
                Return ResourceManager.GetString("r233", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r234() As String
            Get
                Return ResourceManager.GetString("r234", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r235() As String
            Get
                Return ResourceManager.GetString("r235", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r236() As String
            Get
                Return ResourceManager.GetString("r236", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r237() As String
            Get
                Return ResourceManager.GetString("r237", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r238() As String
            Get
                Return ResourceManager.GetString("r238", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r239() As String
            Get
                Return ResourceManager.GetString("r239", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r24() As String
            Get
                Return ResourceManager.GetString("r24", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r240() As String
            Get
                Return ResourceManager.GetString("r240", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r241() As String
            Get
                Return ResourceManager.GetString("r241", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r242() As String
            Get
                Return ResourceManager.GetString("r242", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r243() As String
            Get
                Return ResourceManager.GetString("r243", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r244() As String
            Get
                Return ResourceManager.GetString("r244", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r245() As String
            Get
                Return ResourceManager.GetString("r245", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r246() As String
            Get
                Return ResourceManager.GetString("r246", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r247() As String
            Get
                Return ResourceManager.GetString("r247", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r248() As String
            Get
                Return ResourceManager.GetString("r248", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r249() As String
            Get
                Return ResourceManager.GetString("r249", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r25() As String
            Get
                Return ResourceManager.GetString("r25", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r250() As String
            Get
                Return ResourceManager.GetString("r250", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r251() As String
            Get
                Return ResourceManager.GetString("r251", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r252() As String
            Get
                Return ResourceManager.GetString("r252", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r253() As String
            Get
                Return ResourceManager.GetString("r253", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r254() As String
            Get
                Return ResourceManager.GetString("r254", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r255() As String
            Get
                Return ResourceManager.GetString("r255", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r256() As String
            Get
                Return ResourceManager.GetString("r256", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r257() As String
            Get
                Return ResourceManager.GetString("r257", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r258() As String
            Get
                Return ResourceManager.GetString("r258", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r259() As String
            Get
                Return ResourceManager.GetString("r259", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r26() As String
            Get
                Return ResourceManager.GetString("r26", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r260() As String
            Get
                Return ResourceManager.GetString("r260", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r261() As String
            Get
                Return ResourceManager.GetString("r261", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r262() As String
            Get
                Return ResourceManager.GetString("r262", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r263() As String
            Get
                Return ResourceManager.GetString("r263", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r264() As String
            Get
                Return ResourceManager.GetString("r264", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r265() As String
            Get
                Return ResourceManager.GetString("r265", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r266() As String
            Get
                Return ResourceManager.GetString("r266", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r267() As String
            Get
                Return ResourceManager.GetString("r267", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r268() As String
            Get
                Return ResourceManager.GetString("r268", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r269() As String
            Get
                Return ResourceManager.GetString("r269", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r27() As String
            Get
                Return ResourceManager.GetString("r27", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r270() As String
            Get
                Return ResourceManager.GetString("r270", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r271() As String
            Get
                Return ResourceManager.GetString("r271", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r272() As String
            Get
                Return ResourceManager.GetString("r272", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r273() As String
            Get
                Return ResourceManager.GetString("r273", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r274() As String
            Get
                Return ResourceManager.GetString("r274", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r275() As String
            Get
                Return ResourceManager.GetString("r275", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r276() As String
            Get
                Return ResourceManager.GetString("r276", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r277() As String
            Get
                Return ResourceManager.GetString("r277", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r278() As String
            Get
                Return ResourceManager.GetString("r278", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r279() As String
            Get
                Return ResourceManager.GetString("r279", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r28() As String
            Get
                Return ResourceManager.GetString("r28", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r280() As String
            Get
                Return ResourceManager.GetString("r280", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r281() As String
            Get
                Return ResourceManager.GetString("r281", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r282() As String
            Get
                Return ResourceManager.GetString("r282", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r283() As String
            Get
                Return ResourceManager.GetString("r283", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r284() As String
            Get
                Return ResourceManager.GetString("r284", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r285() As String
            Get
                Return ResourceManager.GetString("r285", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r286() As String
            Get
                Return ResourceManager.GetString("r286", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r287() As String
            Get
                Return ResourceManager.GetString("r287", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r288() As String
            Get
                Return ResourceManager.GetString("r288", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r289() As String
            Get
                Return ResourceManager.GetString("r289", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r29() As String
            Get
                Return ResourceManager.GetString("r29", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r290() As String
            Get
                Return ResourceManager.GetString("r290", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r291() As String
            Get
                Return ResourceManager.GetString("r291", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r292() As String
            Get
                Return ResourceManager.GetString("r292", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r293() As String
            Get
                Return ResourceManager.GetString("r293", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r294() As String
            Get
                Return ResourceManager.GetString("r294", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r295() As String
            Get
                Return ResourceManager.GetString("r295", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r296() As String
            Get
                Return ResourceManager.GetString("r296", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r297() As String
            Get
                Return ResourceManager.GetString("r297", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r298() As String
            Get
                Return ResourceManager.GetString("r298", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r299() As String
            Get
                Return ResourceManager.GetString("r299", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r3() As String
            Get
                Return ResourceManager.GetString("r3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r30() As String
            Get
                Return ResourceManager.GetString("r30", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r300() As String
            Get
                Return ResourceManager.GetString("r300", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r301() As String
            Get
                Return ResourceManager.GetString("r301", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r302() As String
            Get
                Return ResourceManager.GetString("r302", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r303() As String
            Get
                Return ResourceManager.GetString("r303", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r304() As String
            Get
                Return ResourceManager.GetString("r304", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r305() As String
            Get
                Return ResourceManager.GetString("r305", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r306() As String
            Get
                Return ResourceManager.GetString("r306", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r307() As String
            Get
                Return ResourceManager.GetString("r307", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r308() As String
            Get
                Return ResourceManager.GetString("r308", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r309() As String
            Get
                Return ResourceManager.GetString("r309", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r31() As String
            Get
                Return ResourceManager.GetString("r31", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r310() As String
            Get
                Return ResourceManager.GetString("r310", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r311() As String
            Get
                Return ResourceManager.GetString("r311", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r312() As String
            Get
                Return ResourceManager.GetString("r312", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r313() As String
            Get
                Return ResourceManager.GetString("r313", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r314() As String
            Get
                Return ResourceManager.GetString("r314", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r315() As String
            Get
                Return ResourceManager.GetString("r315", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r316() As String
            Get
                Return ResourceManager.GetString("r316", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r317() As String
            Get
                Return ResourceManager.GetString("r317", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r318() As String
            Get
                Return ResourceManager.GetString("r318", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r319() As String
            Get
                Return ResourceManager.GetString("r319", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r32() As String
            Get
                Return ResourceManager.GetString("r32", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r320() As String
            Get
                Return ResourceManager.GetString("r320", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r321() As String
            Get
                Return ResourceManager.GetString("r321", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r322() As String
            Get
                Return ResourceManager.GetString("r322", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r323() As String
            Get
                Return ResourceManager.GetString("r323", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r324() As String
            Get
                Return ResourceManager.GetString("r324", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r325() As String
            Get
                Return ResourceManager.GetString("r325", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r326() As String
            Get
                Return ResourceManager.GetString("r326", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r327() As String
            Get
                Return ResourceManager.GetString("r327", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r328() As String
            Get
                Return ResourceManager.GetString("r328", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r329() As String
            Get
                Return ResourceManager.GetString("r329", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r33() As String
            Get
                Return ResourceManager.GetString("r33", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r330() As String
            Get
                Return ResourceManager.GetString("r330", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r331() As String
            Get
                Return ResourceManager.GetString("r331", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r332() As String
            Get
                Return ResourceManager.GetString("r332", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r333() As String
            Get
                Return ResourceManager.GetString("r333", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r334() As String
            Get
                Return ResourceManager.GetString("r334", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r335() As String
            Get
                Return ResourceManager.GetString("r335", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r336() As String
            Get
                Return ResourceManager.GetString("r336", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r337() As String
            Get
                Return ResourceManager.GetString("r337", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r338() As String
            Get
                Return ResourceManager.GetString("r338", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r339() As String
            Get
                Return ResourceManager.GetString("r339", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r34() As String
            Get
                Return ResourceManager.GetString("r34", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r340() As String
            Get
                Return ResourceManager.GetString("r340", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r341() As String
            Get
                Return ResourceManager.GetString("r341", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r342() As String
            Get
                Return ResourceManager.GetString("r342", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r343() As String
            Get
                Return ResourceManager.GetString("r343", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r344() As String
            Get
                Return ResourceManager.GetString("r344", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r345() As String
            Get
                Return ResourceManager.GetString("r345", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r346() As String
            Get
                Return ResourceManager.GetString("r346", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r347() As String
            Get
                Return ResourceManager.GetString("r347", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r348() As String
            Get
                Return ResourceManager.GetString("r348", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r349() As String
            Get
                Return ResourceManager.GetString("r349", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r35() As String
            Get
                Return ResourceManager.GetString("r35", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r350() As String
            Get
                Return ResourceManager.GetString("r350", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r351() As String
            Get
                Return ResourceManager.GetString("r351", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r352() As String
            Get
                Return ResourceManager.GetString("r352", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r353() As String
            Get
                Return ResourceManager.GetString("r353", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r354() As String
            Get
                Return ResourceManager.GetString("r354", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r355() As String
            Get
                Return ResourceManager.GetString("r355", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r356() As String
            Get
                Return ResourceManager.GetString("r356", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r357() As String
            Get
                Return ResourceManager.GetString("r357", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r358() As String
            Get
                Return ResourceManager.GetString("r358", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r359() As String
            Get
                Return ResourceManager.GetString("r359", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r36() As String
            Get
                Return ResourceManager.GetString("r36", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r360() As String
            Get
                Return ResourceManager.GetString("r360", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r361() As String
            Get
                Return ResourceManager.GetString("r361", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r362() As String
            Get
                Return ResourceManager.GetString("r362", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r363() As String
            Get
                Return ResourceManager.GetString("r363", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r364() As String
            Get
                Return ResourceManager.GetString("r364", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r365() As String
            Get
                Return ResourceManager.GetString("r365", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r366() As String
            Get
                Return ResourceManager.GetString("r366", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r367() As String
            Get
                Return ResourceManager.GetString("r367", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r368() As String
            Get
                Return ResourceManager.GetString("r368", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r369() As String
            Get
                Return ResourceManager.GetString("r369", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r37() As String
            Get
                Return ResourceManager.GetString("r37", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r370() As String
            Get
                Return ResourceManager.GetString("r370", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r371() As String
            Get
                Return ResourceManager.GetString("r371", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r372() As String
            Get
                Return ResourceManager.GetString("r372", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r373() As String
            Get
                Return ResourceManager.GetString("r373", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r374() As String
            Get
                Return ResourceManager.GetString("r374", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r375() As String
            Get
                Return ResourceManager.GetString("r375", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r376() As String
            Get
                Return ResourceManager.GetString("r376", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r377() As String
            Get
                Return ResourceManager.GetString("r377", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r378() As String
            Get
                Return ResourceManager.GetString("r378", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r379() As String
            Get
                Return ResourceManager.GetString("r379", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r38() As String
            Get
                Return ResourceManager.GetString("r38", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r380() As String
            Get
                Return ResourceManager.GetString("r380", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r381() As String
            Get
                Return ResourceManager.GetString("r381", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r382() As String
            Get
                Return ResourceManager.GetString("r382", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r383() As String
            Get
                Return ResourceManager.GetString("r383", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r384() As String
            Get
                Return ResourceManager.GetString("r384", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r385() As String
            Get
                Return ResourceManager.GetString("r385", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r386() As String
            Get
                Return ResourceManager.GetString("r386", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r387() As String
            Get
                Return ResourceManager.GetString("r387", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r388() As String
            Get
                Return ResourceManager.GetString("r388", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r389() As String
            Get
                Return ResourceManager.GetString("r389", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r39() As String
            Get
                Return ResourceManager.GetString("r39", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r390() As String
            Get
                Return ResourceManager.GetString("r390", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r391() As String
            Get
                Return ResourceManager.GetString("r391", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r392() As String
            Get
                Return ResourceManager.GetString("r392", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r393() As String
            Get
                Return ResourceManager.GetString("r393", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r394() As String
            Get
                Return ResourceManager.GetString("r394", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r395() As String
            Get
                Return ResourceManager.GetString("r395", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r396() As String
            Get
                Return ResourceManager.GetString("r396", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r397() As String
            Get
                Return ResourceManager.GetString("r397", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r398() As String
            Get
                Return ResourceManager.GetString("r398", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r399() As String
            Get
                Return ResourceManager.GetString("r399", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r4() As String
            Get
                Return ResourceManager.GetString("r4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r40() As String
            Get
                Return ResourceManager.GetString("r40", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r400() As String
            Get
                Return ResourceManager.GetString("r400", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r401() As String
            Get
                Return ResourceManager.GetString("r401", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r402() As String
            Get
                Return ResourceManager.GetString("r402", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r403() As String
            Get
                Return ResourceManager.GetString("r403", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r404() As String
            Get
                Return ResourceManager.GetString("r404", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r405() As String
            Get
                Return ResourceManager.GetString("r405", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r406() As String
            Get
                Return ResourceManager.GetString("r406", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r407() As String
            Get
                Return ResourceManager.GetString("r407", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r408() As String
            Get
                Return ResourceManager.GetString("r408", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r409() As String
            Get
                Return ResourceManager.GetString("r409", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r41() As String
            Get
                Return ResourceManager.GetString("r41", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r410() As String
            Get
                Return ResourceManager.GetString("r410", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r411() As String
            Get
                Return ResourceManager.GetString("r411", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r412() As String
            Get
                Return ResourceManager.GetString("r412", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r413() As String
            Get
                Return ResourceManager.GetString("r413", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r414() As String
            Get
                Return ResourceManager.GetString("r414", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r415() As String
            Get
                Return ResourceManager.GetString("r415", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r416() As String
            Get
                Return ResourceManager.GetString("r416", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r417() As String
            Get
                Return ResourceManager.GetString("r417", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r418() As String
            Get
                Return ResourceManager.GetString("r418", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r419() As String
            Get
                Return ResourceManager.GetString("r419", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r42() As String
            Get
                Return ResourceManager.GetString("r42", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r420() As String
            Get
                Return ResourceManager.GetString("r420", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r421() As String
            Get
                Return ResourceManager.GetString("r421", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r422() As String
            Get
                Return ResourceManager.GetString("r422", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r423() As String
            Get
                Return ResourceManager.GetString("r423", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r424() As String
            Get
                Return ResourceManager.GetString("r424", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r425() As String
            Get
                Return ResourceManager.GetString("r425", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r426() As String
            Get
                Return ResourceManager.GetString("r426", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r427() As String
            Get
                Return ResourceManager.GetString("r427", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r428() As String
            Get
                Return ResourceManager.GetString("r428", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r429() As String
            Get
                Return ResourceManager.GetString("r429", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r43() As String
            Get
                Return ResourceManager.GetString("r43", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r430() As String
            Get
                Return ResourceManager.GetString("r430", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r431() As String
            Get
                Return ResourceManager.GetString("r431", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r432() As String
            Get
                Return ResourceManager.GetString("r432", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r433() As String
            Get
                Return ResourceManager.GetString("r433", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r434() As String
            Get
                Return ResourceManager.GetString("r434", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r435() As String
            Get
                Return ResourceManager.GetString("r435", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r436() As String
            Get
                Return ResourceManager.GetString("r436", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r437() As String
            Get
                Return ResourceManager.GetString("r437", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r438() As String
            Get
                Return ResourceManager.GetString("r438", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r439() As String
            Get
                Return ResourceManager.GetString("r439", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r44() As String
            Get
                Return ResourceManager.GetString("r44", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r440() As String
            Get
                Return ResourceManager.GetString("r440", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r441() As String
            Get
                Return ResourceManager.GetString("r441", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r442() As String
            Get
                Return ResourceManager.GetString("r442", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r443() As String
            Get
                Return ResourceManager.GetString("r443", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r444() As String
            Get
                Return ResourceManager.GetString("r444", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r445() As String
            Get
                Return ResourceManager.GetString("r445", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r446() As String
            Get
                Return ResourceManager.GetString("r446", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r447() As String
            Get
                Return ResourceManager.GetString("r447", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r448() As String
            Get
                Return ResourceManager.GetString("r448", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r449() As String
            Get
                Return ResourceManager.GetString("r449", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r45() As String
            Get
                Return ResourceManager.GetString("r45", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r450() As String
            Get
                Return ResourceManager.GetString("r450", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r451() As String
            Get
                Return ResourceManager.GetString("r451", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r452() As String
            Get
                Return ResourceManager.GetString("r452", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r453() As String
            Get
                Return ResourceManager.GetString("r453", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r454() As String
            Get
                Return ResourceManager.GetString("r454", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r455() As String
            Get
                Return ResourceManager.GetString("r455", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r456() As String
            Get
                Return ResourceManager.GetString("r456", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r457() As String
            Get
                Return ResourceManager.GetString("r457", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r458() As String
            Get
                Return ResourceManager.GetString("r458", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r459() As String
            Get
                Return ResourceManager.GetString("r459", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r46() As String
            Get
                Return ResourceManager.GetString("r46", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r460() As String
            Get
                Return ResourceManager.GetString("r460", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r461() As String
            Get
                Return ResourceManager.GetString("r461", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r462() As String
            Get
                Return ResourceManager.GetString("r462", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r463() As String
            Get
                Return ResourceManager.GetString("r463", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r464() As String
            Get
                Return ResourceManager.GetString("r464", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r465() As String
            Get
                Return ResourceManager.GetString("r465", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r466() As String
            Get
                Return ResourceManager.GetString("r466", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r467() As String
            Get
                Return ResourceManager.GetString("r467", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r468() As String
            Get
                Return ResourceManager.GetString("r468", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r469() As String
            Get
                Return ResourceManager.GetString("r469", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r47() As String
            Get
                Return ResourceManager.GetString("r47", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r470() As String
            Get
                Return ResourceManager.GetString("r470", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r471() As String
            Get
                Return ResourceManager.GetString("r471", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r472() As String
            Get
                Return ResourceManager.GetString("r472", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r473() As String
            Get
                Return ResourceManager.GetString("r473", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r474() As String
            Get
                Return ResourceManager.GetString("r474", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r475() As String
            Get
                Return ResourceManager.GetString("r475", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r476() As String
            Get
                Return ResourceManager.GetString("r476", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r477() As String
            Get
                Return ResourceManager.GetString("r477", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r478() As String
            Get
                Return ResourceManager.GetString("r478", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r479() As String
            Get
                Return ResourceManager.GetString("r479", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r48() As String
            Get
                Return ResourceManager.GetString("r48", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r480() As String
            Get
                Return ResourceManager.GetString("r480", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r481() As String
            Get
                Return ResourceManager.GetString("r481", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r482() As String
            Get
                Return ResourceManager.GetString("r482", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r483() As String
            Get
                Return ResourceManager.GetString("r483", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r484() As String
            Get
                Return ResourceManager.GetString("r484", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r485() As String
            Get
                Return ResourceManager.GetString("r485", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r486() As String
            Get
                Return ResourceManager.GetString("r486", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r487() As String
            Get
                Return ResourceManager.GetString("r487", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r488() As String
            Get
                Return ResourceManager.GetString("r488", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r489() As String
            Get
                Return ResourceManager.GetString("r489", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r49() As String
            Get
                Return ResourceManager.GetString("r49", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r490() As String
            Get
                Return ResourceManager.GetString("r490", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r491() As String
            Get
                Return ResourceManager.GetString("r491", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r492() As String
            Get
                Return ResourceManager.GetString("r492", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r493() As String
            Get
                Return ResourceManager.GetString("r493", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r494() As String
            Get
                Return ResourceManager.GetString("r494", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r495() As String
            Get
                Return ResourceManager.GetString("r495", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r496() As String
            Get
                Return ResourceManager.GetString("r496", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r497() As String
            Get
                Return ResourceManager.GetString("r497", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r498() As String
            Get
                Return ResourceManager.GetString("r498", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r499() As String
            Get
                Return ResourceManager.GetString("r499", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r5() As String
            Get
                Return ResourceManager.GetString("r5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r50() As String
            Get
                Return ResourceManager.GetString("r50", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r500() As String
            Get
                Return ResourceManager.GetString("r500", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r501() As String
            Get
                Return ResourceManager.GetString("r501", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r502() As String
            Get
                Return ResourceManager.GetString("r502", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r503() As String
            Get
                Return ResourceManager.GetString("r503", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r504() As String
            Get
                Return ResourceManager.GetString("r504", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r505() As String
            Get
                Return ResourceManager.GetString("r505", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r506() As String
            Get
                Return ResourceManager.GetString("r506", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r507() As String
            Get
                Return ResourceManager.GetString("r507", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r508() As String
            Get
                Return ResourceManager.GetString("r508", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r509() As String
            Get
                Return ResourceManager.GetString("r509", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r51() As String
            Get
                Return ResourceManager.GetString("r51", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r510() As String
            Get
                Return ResourceManager.GetString("r510", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r511() As String
            Get
                Return ResourceManager.GetString("r511", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r512() As String
            Get
                Return ResourceManager.GetString("r512", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r513() As String
            Get
                Return ResourceManager.GetString("r513", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r514() As String
            Get
                Return ResourceManager.GetString("r514", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r515() As String
            Get
                Return ResourceManager.GetString("r515", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r516() As String
            Get
                Return ResourceManager.GetString("r516", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r517() As String
            Get
                Return ResourceManager.GetString("r517", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r518() As String
            Get
                Return ResourceManager.GetString("r518", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r519() As String
            Get
                Return ResourceManager.GetString("r519", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r52() As String
            Get
                Return ResourceManager.GetString("r52", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r520() As String
            Get
                Return ResourceManager.GetString("r520", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r521() As String
            Get
                Return ResourceManager.GetString("r521", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r522() As String
            Get
                Return ResourceManager.GetString("r522", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r523() As String
            Get
                Return ResourceManager.GetString("r523", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r524() As String
            Get
                Return ResourceManager.GetString("r524", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r525() As String
            Get
                Return ResourceManager.GetString("r525", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r526() As String
            Get
                Return ResourceManager.GetString("r526", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r527() As String
            Get
                Return ResourceManager.GetString("r527", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r528() As String
            Get
                Return ResourceManager.GetString("r528", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r529() As String
            Get
                Return ResourceManager.GetString("r529", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r53() As String
            Get
                Return ResourceManager.GetString("r53", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r530() As String
            Get
                Return ResourceManager.GetString("r530", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r531() As String
            Get
                Return ResourceManager.GetString("r531", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r532() As String
            Get
                Return ResourceManager.GetString("r532", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r533() As String
            Get
                Return ResourceManager.GetString("r533", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r534() As String
            Get
                Return ResourceManager.GetString("r534", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r535() As String
            Get
                Return ResourceManager.GetString("r535", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r536() As String
            Get
                Return ResourceManager.GetString("r536", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r537() As String
            Get
                Return ResourceManager.GetString("r537", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r538() As String
            Get
                Return ResourceManager.GetString("r538", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r539() As String
            Get
                Return ResourceManager.GetString("r539", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r54() As String
            Get
                Return ResourceManager.GetString("r54", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r540() As String
            Get
                Return ResourceManager.GetString("r540", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r541() As String
            Get
                Return ResourceManager.GetString("r541", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r542() As String
            Get
                Return ResourceManager.GetString("r542", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r543() As String
            Get
                Return ResourceManager.GetString("r543", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r544() As String
            Get
                Return ResourceManager.GetString("r544", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r545() As String
            Get
                Return ResourceManager.GetString("r545", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r546() As String
            Get
                Return ResourceManager.GetString("r546", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r547() As String
            Get
                Return ResourceManager.GetString("r547", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r548() As String
            Get
                Return ResourceManager.GetString("r548", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r549() As String
            Get
                Return ResourceManager.GetString("r549", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r55() As String
            Get
                Return ResourceManager.GetString("r55", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r550() As String
            Get
                Return ResourceManager.GetString("r550", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r551() As String
            Get
                Return ResourceManager.GetString("r551", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r552() As String
            Get
                Return ResourceManager.GetString("r552", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r553() As String
            Get
                Return ResourceManager.GetString("r553", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r554() As String
            Get
                Return ResourceManager.GetString("r554", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r555() As String
            Get
                Return ResourceManager.GetString("r555", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r556() As String
            Get
                Return ResourceManager.GetString("r556", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r557() As String
            Get
                Return ResourceManager.GetString("r557", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r558() As String
            Get
                Return ResourceManager.GetString("r558", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r559() As String
            Get
                Return ResourceManager.GetString("r559", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r56() As String
            Get
                Return ResourceManager.GetString("r56", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r560() As String
            Get
                Return ResourceManager.GetString("r560", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r561() As String
            Get
                Return ResourceManager.GetString("r561", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r562() As String
            Get
                Return ResourceManager.GetString("r562", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r563() As String
            Get
                Return ResourceManager.GetString("r563", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r564() As String
            Get
                Return ResourceManager.GetString("r564", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r565() As String
            Get
                Return ResourceManager.GetString("r565", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r566() As String
            Get
                Return ResourceManager.GetString("r566", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r567() As String
            Get
                Return ResourceManager.GetString("r567", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r568() As String
            Get
                Return ResourceManager.GetString("r568", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r569() As String
            Get
                Return ResourceManager.GetString("r569", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r57() As String
            Get
                Return ResourceManager.GetString("r57", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r570() As String
            Get
                Return ResourceManager.GetString("r570", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r571() As String
            Get
                Return ResourceManager.GetString("r571", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r572() As String
            Get
                Return ResourceManager.GetString("r572", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r573() As String
            Get
                Return ResourceManager.GetString("r573", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r574() As String
            Get
                Return ResourceManager.GetString("r574", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r575() As String
            Get
                Return ResourceManager.GetString("r575", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r576() As String
            Get
                Return ResourceManager.GetString("r576", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r577() As String
            Get
                Return ResourceManager.GetString("r577", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r578() As String
            Get
                Return ResourceManager.GetString("r578", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r579() As String
            Get
                Return ResourceManager.GetString("r579", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r58() As String
            Get
                Return ResourceManager.GetString("r58", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r580() As String
            Get
                Return ResourceManager.GetString("r580", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r581() As String
            Get
                Return ResourceManager.GetString("r581", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r582() As String
            Get
                Return ResourceManager.GetString("r582", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r583() As String
            Get
                Return ResourceManager.GetString("r583", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r584() As String
            Get
                Return ResourceManager.GetString("r584", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r585() As String
            Get
                Return ResourceManager.GetString("r585", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r586() As String
            Get
                Return ResourceManager.GetString("r586", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r587() As String
            Get
                Return ResourceManager.GetString("r587", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r588() As String
            Get
                Return ResourceManager.GetString("r588", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r589() As String
            Get
                Return ResourceManager.GetString("r589", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r59() As String
            Get
                Return ResourceManager.GetString("r59", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r590() As String
            Get
                Return ResourceManager.GetString("r590", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r591() As String
            Get
                Return ResourceManager.GetString("r591", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r592() As String
            Get
                Return ResourceManager.GetString("r592", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r593() As String
            Get
                Return ResourceManager.GetString("r593", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r594() As String
            Get
                Return ResourceManager.GetString("r594", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r595() As String
            Get
                Return ResourceManager.GetString("r595", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r596() As String
            Get
                Return ResourceManager.GetString("r596", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r597() As String
            Get
                Return ResourceManager.GetString("r597", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r598() As String
            Get
                Return ResourceManager.GetString("r598", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r599() As String
            Get
                Return ResourceManager.GetString("r599", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r6() As String
            Get
                Return ResourceManager.GetString("r6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r60() As String
            Get
                Return ResourceManager.GetString("r60", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r600() As String
            Get
                Return ResourceManager.GetString("r600", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r601() As String
            Get
                Return ResourceManager.GetString("r601", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r602() As String
            Get
                Return ResourceManager.GetString("r602", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r603() As String
            Get
                Return ResourceManager.GetString("r603", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r604() As String
            Get
                Return ResourceManager.GetString("r604", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r605() As String
            Get
                Return ResourceManager.GetString("r605", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r606() As String
            Get
                Return ResourceManager.GetString("r606", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r607() As String
            Get
                Return ResourceManager.GetString("r607", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r608() As String
            Get
                Return ResourceManager.GetString("r608", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r609() As String
            Get
                Return ResourceManager.GetString("r609", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r61() As String
            Get
                Return ResourceManager.GetString("r61", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r610() As String
            Get
                Return ResourceManager.GetString("r610", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r611() As String
            Get
                Return ResourceManager.GetString("r611", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r612() As String
            Get
                Return ResourceManager.GetString("r612", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r613() As String
            Get
                Return ResourceManager.GetString("r613", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r614() As String
            Get
                Return ResourceManager.GetString("r614", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r615() As String
            Get
                Return ResourceManager.GetString("r615", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r616() As String
            Get
                Return ResourceManager.GetString("r616", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r617() As String
            Get
                Return ResourceManager.GetString("r617", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r618() As String
            Get
                Return ResourceManager.GetString("r618", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r619() As String
            Get
                Return ResourceManager.GetString("r619", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r62() As String
            Get
                Return ResourceManager.GetString("r62", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r620() As String
            Get
                Return ResourceManager.GetString("r620", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r621() As String
            Get
                Return ResourceManager.GetString("r621", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r622() As String
            Get
                Return ResourceManager.GetString("r622", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r623() As String
            Get
                Return ResourceManager.GetString("r623", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r624() As String
            Get
                Return ResourceManager.GetString("r624", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r625() As String
            Get
                Return ResourceManager.GetString("r625", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r626() As String
            Get
                Return ResourceManager.GetString("r626", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r627() As String
            Get
                Return ResourceManager.GetString("r627", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r628() As String
            Get
                Return ResourceManager.GetString("r628", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r629() As String
            Get
                Return ResourceManager.GetString("r629", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r63() As String
            Get
                Return ResourceManager.GetString("r63", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r630() As String
            Get
                Return ResourceManager.GetString("r630", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r631() As String
            Get
                Return ResourceManager.GetString("r631", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r632() As String
            Get
                Return ResourceManager.GetString("r632", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r633() As String
            Get
                Return ResourceManager.GetString("r633", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r634() As String
            Get
                Return ResourceManager.GetString("r634", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r635() As String
            Get
                Return ResourceManager.GetString("r635", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r636() As String
            Get
                Return ResourceManager.GetString("r636", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r637() As String
            Get
                Return ResourceManager.GetString("r637", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r638() As String
            Get
                Return ResourceManager.GetString("r638", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r639() As String
            Get
                Return ResourceManager.GetString("r639", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r64() As String
            Get
                Return ResourceManager.GetString("r64", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r640() As String
            Get
                Return ResourceManager.GetString("r640", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r641() As String
            Get
                Return ResourceManager.GetString("r641", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r642() As String
            Get
                Return ResourceManager.GetString("r642", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r643() As String
            Get
                Return ResourceManager.GetString("r643", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r644() As String
            Get
                Return ResourceManager.GetString("r644", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r645() As String
            Get
                Return ResourceManager.GetString("r645", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r646() As String
            Get
                Return ResourceManager.GetString("r646", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r647() As String
            Get
                Return ResourceManager.GetString("r647", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r648() As String
            Get
                Return ResourceManager.GetString("r648", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r649() As String
            Get
                Return ResourceManager.GetString("r649", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r65() As String
            Get
                Return ResourceManager.GetString("r65", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r650() As String
            Get
                Return ResourceManager.GetString("r650", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r651() As String
            Get
                Return ResourceManager.GetString("r651", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r652() As String
            Get
                Return ResourceManager.GetString("r652", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r653() As String
            Get
                Return ResourceManager.GetString("r653", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r654() As String
            Get
                Return ResourceManager.GetString("r654", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r655() As String
            Get
                Return ResourceManager.GetString("r655", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r656() As String
            Get
                Return ResourceManager.GetString("r656", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r657() As String
            Get
                Return ResourceManager.GetString("r657", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r658() As String
            Get
                Return ResourceManager.GetString("r658", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r659() As String
            Get
                Return ResourceManager.GetString("r659", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r66() As String
            Get
                Return ResourceManager.GetString("r66", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r660() As String
            Get
                Return ResourceManager.GetString("r660", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r661() As String
            Get
                Return ResourceManager.GetString("r661", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r662() As String
            Get
                Return ResourceManager.GetString("r662", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r663() As String
            Get
                Return ResourceManager.GetString("r663", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r664() As String
            Get
                Return ResourceManager.GetString("r664", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r665() As String
            Get
                Return ResourceManager.GetString("r665", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r666() As String
            Get
                Return ResourceManager.GetString("r666", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r667() As String
            Get
                Return ResourceManager.GetString("r667", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r668() As String
            Get
                Return ResourceManager.GetString("r668", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r669() As String
            Get
                Return ResourceManager.GetString("r669", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r67() As String
            Get
                Return ResourceManager.GetString("r67", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r670() As String
            Get
                Return ResourceManager.GetString("r670", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r671() As String
            Get
                Return ResourceManager.GetString("r671", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r672() As String
            Get
                Return ResourceManager.GetString("r672", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r673() As String
            Get
                Return ResourceManager.GetString("r673", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r674() As String
            Get
                Return ResourceManager.GetString("r674", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r675() As String
            Get
                Return ResourceManager.GetString("r675", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r676() As String
            Get
                Return ResourceManager.GetString("r676", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r677() As String
            Get
                Return ResourceManager.GetString("r677", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r678() As String
            Get
                Return ResourceManager.GetString("r678", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r679() As String
            Get
                Return ResourceManager.GetString("r679", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r68() As String
            Get
                Return ResourceManager.GetString("r68", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r680() As String
            Get
                Return ResourceManager.GetString("r680", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r681() As String
            Get
                Return ResourceManager.GetString("r681", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r682() As String
            Get
                Return ResourceManager.GetString("r682", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r683() As String
            Get
                Return ResourceManager.GetString("r683", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r684() As String
            Get
                Return ResourceManager.GetString("r684", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r685() As String
            Get
                Return ResourceManager.GetString("r685", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r686() As String
            Get
                Return ResourceManager.GetString("r686", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r687() As String
            Get
                Return ResourceManager.GetString("r687", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r688() As String
            Get
                Return ResourceManager.GetString("r688", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r689() As String
            Get
                Return ResourceManager.GetString("r689", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r69() As String
            Get
                Return ResourceManager.GetString("r69", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r690() As String
            Get
                Return ResourceManager.GetString("r690", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r691() As String
            Get
                Return ResourceManager.GetString("r691", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r692() As String
            Get
                Return ResourceManager.GetString("r692", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r693() As String
            Get
                Return ResourceManager.GetString("r693", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r694() As String
            Get
                Return ResourceManager.GetString("r694", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r695() As String
            Get
                Return ResourceManager.GetString("r695", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r696() As String
            Get
                Return ResourceManager.GetString("r696", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r697() As String
            Get
                Return ResourceManager.GetString("r697", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r698() As String
            Get
                Return ResourceManager.GetString("r698", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r699() As String
            Get
                Return ResourceManager.GetString("r699", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r7() As String
            Get
                Return ResourceManager.GetString("r7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r70() As String
            Get
                Return ResourceManager.GetString("r70", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r700() As String
            Get
                Return ResourceManager.GetString("r700", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r701() As String
            Get
                Return ResourceManager.GetString("r701", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r702() As String
            Get
                Return ResourceManager.GetString("r702", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r703() As String
            Get
                Return ResourceManager.GetString("r703", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r704() As String
            Get
                Return ResourceManager.GetString("r704", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r705() As String
            Get
                Return ResourceManager.GetString("r705", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r706() As String
            Get
                Return ResourceManager.GetString("r706", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r707() As String
            Get
                Return ResourceManager.GetString("r707", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r708() As String
            Get
                Return ResourceManager.GetString("r708", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r709() As String
            Get
                Return ResourceManager.GetString("r709", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r71() As String
            Get
                Return ResourceManager.GetString("r71", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r710() As String
            Get
                Return ResourceManager.GetString("r710", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r711() As String
            Get
                Return ResourceManager.GetString("r711", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r712() As String
            Get
                Return ResourceManager.GetString("r712", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r713() As String
            Get
                Return ResourceManager.GetString("r713", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r714() As String
            Get
                Return ResourceManager.GetString("r714", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r715() As String
            Get
                Return ResourceManager.GetString("r715", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r716() As String
            Get
                Return ResourceManager.GetString("r716", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r717() As String
            Get
                Return ResourceManager.GetString("r717", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r718() As String
            Get
                Return ResourceManager.GetString("r718", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r719() As String
            Get
                Return ResourceManager.GetString("r719", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r72() As String
            Get
                Return ResourceManager.GetString("r72", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r720() As String
            Get
                Return ResourceManager.GetString("r720", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r721() As String
            Get
                Return ResourceManager.GetString("r721", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r722() As String
            Get
                Return ResourceManager.GetString("r722", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r723() As String
            Get
                Return ResourceManager.GetString("r723", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r724() As String
            Get
                Return ResourceManager.GetString("r724", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r725() As String
            Get
                Return ResourceManager.GetString("r725", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r726() As String
            Get
                Return ResourceManager.GetString("r726", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r727() As String
            Get
                Return ResourceManager.GetString("r727", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r728() As String
            Get
                Return ResourceManager.GetString("r728", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r729() As String
            Get
                Return ResourceManager.GetString("r729", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r73() As String
            Get
                Return ResourceManager.GetString("r73", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r730() As String
            Get
                Return ResourceManager.GetString("r730", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r731() As String
            Get
                Return ResourceManager.GetString("r731", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r732() As String
            Get
                Return ResourceManager.GetString("r732", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r733() As String
            Get
                Return ResourceManager.GetString("r733", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r734() As String
            Get
                Return ResourceManager.GetString("r734", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r735() As String
            Get
                Return ResourceManager.GetString("r735", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r736() As String
            Get
                Return ResourceManager.GetString("r736", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r737() As String
            Get
                Return ResourceManager.GetString("r737", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r738() As String
            Get
                Return ResourceManager.GetString("r738", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r739() As String
            Get
                Return ResourceManager.GetString("r739", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r74() As String
            Get
                Return ResourceManager.GetString("r74", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r740() As String
            Get
                Return ResourceManager.GetString("r740", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r741() As String
            Get
                Return ResourceManager.GetString("r741", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r742() As String
            Get
                Return ResourceManager.GetString("r742", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r743() As String
            Get
                Return ResourceManager.GetString("r743", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r744() As String
            Get
                Return ResourceManager.GetString("r744", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r745() As String
            Get
                Return ResourceManager.GetString("r745", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r746() As String
            Get
                Return ResourceManager.GetString("r746", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r747() As String
            Get
                Return ResourceManager.GetString("r747", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r748() As String
            Get
                Return ResourceManager.GetString("r748", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r749() As String
            Get
                Return ResourceManager.GetString("r749", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r75() As String
            Get
                Return ResourceManager.GetString("r75", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r750() As String
            Get
                Return ResourceManager.GetString("r750", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r751() As String
            Get
                Return ResourceManager.GetString("r751", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r752() As String
            Get
                Return ResourceManager.GetString("r752", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r753() As String
            Get
                Return ResourceManager.GetString("r753", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r754() As String
            Get
                Return ResourceManager.GetString("r754", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r755() As String
            Get
                Return ResourceManager.GetString("r755", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r756() As String
            Get
                Return ResourceManager.GetString("r756", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r757() As String
            Get
                Return ResourceManager.GetString("r757", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r758() As String
            Get
                Return ResourceManager.GetString("r758", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r759() As String
            Get
                Return ResourceManager.GetString("r759", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r76() As String
            Get
                Return ResourceManager.GetString("r76", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r760() As String
            Get
                Return ResourceManager.GetString("r760", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r761() As String
            Get
                Return ResourceManager.GetString("r761", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r762() As String
            Get
                Return ResourceManager.GetString("r762", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r763() As String
            Get
                Return ResourceManager.GetString("r763", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r764() As String
            Get
                Return ResourceManager.GetString("r764", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r765() As String
            Get
                Return ResourceManager.GetString("r765", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r766() As String
            Get
                Return ResourceManager.GetString("r766", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r767() As String
            Get
                Return ResourceManager.GetString("r767", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r768() As String
            Get
                Return ResourceManager.GetString("r768", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r769() As String
            Get
                Return ResourceManager.GetString("r769", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r77() As String
            Get
                Return ResourceManager.GetString("r77", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r770() As String
            Get
                Return ResourceManager.GetString("r770", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r771() As String
            Get
                Return ResourceManager.GetString("r771", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r772() As String
            Get
                Return ResourceManager.GetString("r772", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r773() As String
            Get
                Return ResourceManager.GetString("r773", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r774() As String
            Get
                Return ResourceManager.GetString("r774", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r775() As String
            Get
                Return ResourceManager.GetString("r775", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r776() As String
            Get
                Return ResourceManager.GetString("r776", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r777() As String
            Get
                Return ResourceManager.GetString("r777", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r778() As String
            Get
                Return ResourceManager.GetString("r778", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r779() As String
            Get
                Return ResourceManager.GetString("r779", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r78() As String
            Get
                Return ResourceManager.GetString("r78", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r780() As String
            Get
                Return ResourceManager.GetString("r780", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r781() As String
            Get
                Return ResourceManager.GetString("r781", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r782() As String
            Get
                Return ResourceManager.GetString("r782", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r783() As String
            Get
                Return ResourceManager.GetString("r783", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r784() As String
            Get
                Return ResourceManager.GetString("r784", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r785() As String
            Get
                Return ResourceManager.GetString("r785", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r786() As String
            Get
                Return ResourceManager.GetString("r786", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r787() As String
            Get
                Return ResourceManager.GetString("r787", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r788() As String
            Get
                Return ResourceManager.GetString("r788", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r789() As String
            Get
                Return ResourceManager.GetString("r789", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r79() As String
            Get
                Return ResourceManager.GetString("r79", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r790() As String
            Get
                Return ResourceManager.GetString("r790", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r791() As String
            Get
                Return ResourceManager.GetString("r791", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r792() As String
            Get
                Return ResourceManager.GetString("r792", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r793() As String
            Get
                Return ResourceManager.GetString("r793", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r794() As String
            Get
                Return ResourceManager.GetString("r794", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r795() As String
            Get
                Return ResourceManager.GetString("r795", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r796() As String
            Get
                Return ResourceManager.GetString("r796", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r797() As String
            Get
                Return ResourceManager.GetString("r797", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r798() As String
            Get
                Return ResourceManager.GetString("r798", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r799() As String
            Get
                Return ResourceManager.GetString("r799", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r8() As String
            Get
                Return ResourceManager.GetString("r8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r80() As String
            Get
                Return ResourceManager.GetString("r80", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r800() As String
            Get
                Return ResourceManager.GetString("r800", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r801() As String
            Get
                Return ResourceManager.GetString("r801", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r802() As String
            Get
                Return ResourceManager.GetString("r802", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r803() As String
            Get
                Return ResourceManager.GetString("r803", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r804() As String
            Get
                Return ResourceManager.GetString("r804", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r805() As String
            Get
                Return ResourceManager.GetString("r805", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r806() As String
            Get
                Return ResourceManager.GetString("r806", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r807() As String
            Get
                Return ResourceManager.GetString("r807", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r808() As String
            Get
                Return ResourceManager.GetString("r808", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r809() As String
            Get
                Return ResourceManager.GetString("r809", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r81() As String
            Get
                Return ResourceManager.GetString("r81", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r810() As String
            Get
                Return ResourceManager.GetString("r810", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r811() As String
            Get
                Return ResourceManager.GetString("r811", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r812() As String
            Get
                Return ResourceManager.GetString("r812", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r813() As String
            Get
                Return ResourceManager.GetString("r813", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r814() As String
            Get
                Return ResourceManager.GetString("r814", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r815() As String
            Get
                Return ResourceManager.GetString("r815", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r816() As String
            Get
                Return ResourceManager.GetString("r816", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r817() As String
            Get
                Return ResourceManager.GetString("r817", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r818() As String
            Get
                Return ResourceManager.GetString("r818", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r819() As String
            Get
                Return ResourceManager.GetString("r819", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r82() As String
            Get
                Return ResourceManager.GetString("r82", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r820() As String
            Get
                Return ResourceManager.GetString("r820", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r821() As String
            Get
                Return ResourceManager.GetString("r821", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r822() As String
            Get
                Return ResourceManager.GetString("r822", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r823() As String
            Get
                Return ResourceManager.GetString("r823", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r824() As String
            Get
                Return ResourceManager.GetString("r824", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r825() As String
            Get
                Return ResourceManager.GetString("r825", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r826() As String
            Get
                Return ResourceManager.GetString("r826", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r827() As String
            Get
                Return ResourceManager.GetString("r827", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r828() As String
            Get
                Return ResourceManager.GetString("r828", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r829() As String
            Get
                Return ResourceManager.GetString("r829", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r83() As String
            Get
                Return ResourceManager.GetString("r83", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r830() As String
            Get
                Return ResourceManager.GetString("r830", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r831() As String
            Get
                Return ResourceManager.GetString("r831", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r832() As String
            Get
                Return ResourceManager.GetString("r832", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r833() As String
            Get
                Return ResourceManager.GetString("r833", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r834() As String
            Get
                Return ResourceManager.GetString("r834", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r835() As String
            Get
                Return ResourceManager.GetString("r835", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r836() As String
            Get
                Return ResourceManager.GetString("r836", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r837() As String
            Get
                Return ResourceManager.GetString("r837", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r838() As String
            Get
                Return ResourceManager.GetString("r838", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r839() As String
            Get
                Return ResourceManager.GetString("r839", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r84() As String
            Get
                Return ResourceManager.GetString("r84", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r840() As String
            Get
                Return ResourceManager.GetString("r840", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r841() As String
            Get
                Return ResourceManager.GetString("r841", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r842() As String
            Get
                Return ResourceManager.GetString("r842", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r843() As String
            Get
                Return ResourceManager.GetString("r843", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r844() As String
            Get
                Return ResourceManager.GetString("r844", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r845() As String
            Get
                Return ResourceManager.GetString("r845", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r846() As String
            Get
                Return ResourceManager.GetString("r846", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r847() As String
            Get
                Return ResourceManager.GetString("r847", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r848() As String
            Get
                Return ResourceManager.GetString("r848", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r849() As String
            Get
                Return ResourceManager.GetString("r849", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r85() As String
            Get
                Return ResourceManager.GetString("r85", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r850() As String
            Get
                Return ResourceManager.GetString("r850", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r851() As String
            Get
                Return ResourceManager.GetString("r851", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r852() As String
            Get
                Return ResourceManager.GetString("r852", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r853() As String
            Get
                Return ResourceManager.GetString("r853", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r854() As String
            Get
                Return ResourceManager.GetString("r854", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r855() As String
            Get
                Return ResourceManager.GetString("r855", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r856() As String
            Get
                Return ResourceManager.GetString("r856", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r857() As String
            Get
                Return ResourceManager.GetString("r857", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r858() As String
            Get
                Return ResourceManager.GetString("r858", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r859() As String
            Get
                Return ResourceManager.GetString("r859", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r86() As String
            Get
                Return ResourceManager.GetString("r86", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r860() As String
            Get
                Return ResourceManager.GetString("r860", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r861() As String
            Get
                Return ResourceManager.GetString("r861", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r862() As String
            Get
                Return ResourceManager.GetString("r862", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r863() As String
            Get
                Return ResourceManager.GetString("r863", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r864() As String
            Get
                Return ResourceManager.GetString("r864", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r865() As String
            Get
                Return ResourceManager.GetString("r865", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r866() As String
            Get
                Return ResourceManager.GetString("r866", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r867() As String
            Get
                Return ResourceManager.GetString("r867", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r868() As String
            Get
                Return ResourceManager.GetString("r868", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r869() As String
            Get
                Return ResourceManager.GetString("r869", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r87() As String
            Get
                Return ResourceManager.GetString("r87", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r870() As String
            Get
                Return ResourceManager.GetString("r870", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r871() As String
            Get
                Return ResourceManager.GetString("r871", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r872() As String
            Get
                Return ResourceManager.GetString("r872", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r873() As String
            Get
                Return ResourceManager.GetString("r873", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r874() As String
            Get
                Return ResourceManager.GetString("r874", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r875() As String
            Get
                Return ResourceManager.GetString("r875", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r876() As String
            Get
                Return ResourceManager.GetString("r876", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r877() As String
            Get
                Return ResourceManager.GetString("r877", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r878() As String
            Get
                Return ResourceManager.GetString("r878", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r879() As String
            Get
                Return ResourceManager.GetString("r879", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r88() As String
            Get
                Return ResourceManager.GetString("r88", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r880() As String
            Get
                Return ResourceManager.GetString("r880", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r881() As String
            Get
                Return ResourceManager.GetString("r881", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r882() As String
            Get
                Return ResourceManager.GetString("r882", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r883() As String
            Get
                Return ResourceManager.GetString("r883", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r884() As String
            Get
                Return ResourceManager.GetString("r884", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r885() As String
            Get
                Return ResourceManager.GetString("r885", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r886() As String
            Get
                Return ResourceManager.GetString("r886", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r887() As String
            Get
                Return ResourceManager.GetString("r887", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r888() As String
            Get
                Return ResourceManager.GetString("r888", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r889() As String
            Get
                Return ResourceManager.GetString("r889", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r89() As String
            Get
                Return ResourceManager.GetString("r89", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r890() As String
            Get
                Return ResourceManager.GetString("r890", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r891() As String
            Get
                Return ResourceManager.GetString("r891", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r892() As String
            Get
                Return ResourceManager.GetString("r892", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r893() As String
            Get
                Return ResourceManager.GetString("r893", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r894() As String
            Get
                Return ResourceManager.GetString("r894", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r895() As String
            Get
                Return ResourceManager.GetString("r895", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r896() As String
            Get
                Return ResourceManager.GetString("r896", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r897() As String
            Get
                Return ResourceManager.GetString("r897", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r898() As String
            Get
                Return ResourceManager.GetString("r898", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r899() As String
            Get
                Return ResourceManager.GetString("r899", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r9() As String
            Get
                Return ResourceManager.GetString("r9", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r90() As String
            Get
                Return ResourceManager.GetString("r90", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r900() As String
            Get
                Return ResourceManager.GetString("r900", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r901() As String
            Get
                Return ResourceManager.GetString("r901", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r902() As String
            Get
                Return ResourceManager.GetString("r902", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r903() As String
            Get
                Return ResourceManager.GetString("r903", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r904() As String
            Get
                Return ResourceManager.GetString("r904", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r905() As String
            Get
                Return ResourceManager.GetString("r905", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r906() As String
            Get
                Return ResourceManager.GetString("r906", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r907() As String
            Get
                Return ResourceManager.GetString("r907", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r908() As String
            Get
                Return ResourceManager.GetString("r908", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r909() As String
            Get
                Return ResourceManager.GetString("r909", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r91() As String
            Get
                Return ResourceManager.GetString("r91", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r910() As String
            Get
                Return ResourceManager.GetString("r910", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r911() As String
            Get
                Return ResourceManager.GetString("r911", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r912() As String
            Get
                Return ResourceManager.GetString("r912", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r913() As String
            Get
                Return ResourceManager.GetString("r913", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r914() As String
            Get
                Return ResourceManager.GetString("r914", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r915() As String
            Get
                Return ResourceManager.GetString("r915", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r916() As String
            Get
                Return ResourceManager.GetString("r916", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r917() As String
            Get
                Return ResourceManager.GetString("r917", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r918() As String
            Get
                Return ResourceManager.GetString("r918", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r919() As String
            Get
                Return ResourceManager.GetString("r919", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r92() As String
            Get
                Return ResourceManager.GetString("r92", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r920() As String
            Get
                Return ResourceManager.GetString("r920", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r921() As String
            Get
                Return ResourceManager.GetString("r921", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r922() As String
            Get
                Return ResourceManager.GetString("r922", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r923() As String
            Get
                Return ResourceManager.GetString("r923", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r924() As String
            Get
                Return ResourceManager.GetString("r924", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r925() As String
            Get
                Return ResourceManager.GetString("r925", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r926() As String
            Get
                Return ResourceManager.GetString("r926", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r927() As String
            Get
                Return ResourceManager.GetString("r927", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r928() As String
            Get
                Return ResourceManager.GetString("r928", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r929() As String
            Get
                Return ResourceManager.GetString("r929", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r93() As String
            Get
                Return ResourceManager.GetString("r93", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r930() As String
            Get
                Return ResourceManager.GetString("r930", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r931() As String
            Get
                Return ResourceManager.GetString("r931", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r932() As String
            Get
                Return ResourceManager.GetString("r932", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r933() As String
            Get
                Return ResourceManager.GetString("r933", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r934() As String
            Get
                Return ResourceManager.GetString("r934", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r935() As String
            Get
                Return ResourceManager.GetString("r935", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r936() As String
            Get
                Return ResourceManager.GetString("r936", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r937() As String
            Get
                Return ResourceManager.GetString("r937", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r938() As String
            Get
                Return ResourceManager.GetString("r938", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r939() As String
            Get
                Return ResourceManager.GetString("r939", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r94() As String
            Get
                Return ResourceManager.GetString("r94", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r940() As String
            Get
                Return ResourceManager.GetString("r940", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r941() As String
            Get
                Return ResourceManager.GetString("r941", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r942() As String
            Get
                Return ResourceManager.GetString("r942", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r943() As String
            Get
                Return ResourceManager.GetString("r943", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r944() As String
            Get
                Return ResourceManager.GetString("r944", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r945() As String
            Get
                Return ResourceManager.GetString("r945", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r946() As String
            Get
                Return ResourceManager.GetString("r946", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r947() As String
            Get
                Return ResourceManager.GetString("r947", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r948() As String
            Get
                Return ResourceManager.GetString("r948", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r949() As String
            Get
                Return ResourceManager.GetString("r949", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r95() As String
            Get
                Return ResourceManager.GetString("r95", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r950() As String
            Get
                Return ResourceManager.GetString("r950", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r951() As String
            Get
                Return ResourceManager.GetString("r951", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r952() As String
            Get
                Return ResourceManager.GetString("r952", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r953() As String
            Get
                Return ResourceManager.GetString("r953", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r954() As String
            Get
                Return ResourceManager.GetString("r954", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r955() As String
            Get
                Return ResourceManager.GetString("r955", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r956() As String
            Get
                Return ResourceManager.GetString("r956", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r957() As String
            Get
                Return ResourceManager.GetString("r957", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r958() As String
            Get
                Return ResourceManager.GetString("r958", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r959() As String
            Get
                Return ResourceManager.GetString("r959", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r96() As String
            Get
                Return ResourceManager.GetString("r96", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r960() As String
            Get
                Return ResourceManager.GetString("r960", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r961() As String
            Get
                Return ResourceManager.GetString("r961", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r962() As String
            Get
                Return ResourceManager.GetString("r962", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r963() As String
            Get
                Return ResourceManager.GetString("r963", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r964() As String
            Get
                Return ResourceManager.GetString("r964", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r965() As String
            Get
                Return ResourceManager.GetString("r965", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r966() As String
            Get
                Return ResourceManager.GetString("r966", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r967() As String
            Get
                Return ResourceManager.GetString("r967", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r968() As String
            Get
                Return ResourceManager.GetString("r968", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r969() As String
            Get
                Return ResourceManager.GetString("r969", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r97() As String
            Get
                Return ResourceManager.GetString("r97", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r970() As String
            Get
                Return ResourceManager.GetString("r970", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r971() As String
            Get
                Return ResourceManager.GetString("r971", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r972() As String
            Get
                Return ResourceManager.GetString("r972", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r973() As String
            Get
                Return ResourceManager.GetString("r973", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r974() As String
            Get
                Return ResourceManager.GetString("r974", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r975() As String
            Get
                Return ResourceManager.GetString("r975", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r976() As String
            Get
                Return ResourceManager.GetString("r976", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r977() As String
            Get
                Return ResourceManager.GetString("r977", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r978() As String
            Get
                Return ResourceManager.GetString("r978", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r979() As String
            Get
                Return ResourceManager.GetString("r979", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r98() As String
            Get
                Return ResourceManager.GetString("r98", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r980() As String
            Get
                Return ResourceManager.GetString("r980", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r981() As String
            Get
                Return ResourceManager.GetString("r981", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r982() As String
            Get
                Return ResourceManager.GetString("r982", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r983() As String
            Get
                Return ResourceManager.GetString("r983", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r984() As String
            Get
                Return ResourceManager.GetString("r984", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r985() As String
            Get
                Return ResourceManager.GetString("r985", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r986() As String
            Get
                Return ResourceManager.GetString("r986", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r987() As String
            Get
                Return ResourceManager.GetString("r987", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r988() As String
            Get
                Return ResourceManager.GetString("r988", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r989() As String
            Get
                Return ResourceManager.GetString("r989", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r99() As String
            Get
                Return ResourceManager.GetString("r99", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r990() As String
            Get
                Return ResourceManager.GetString("r990", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r991() As String
            Get
                Return ResourceManager.GetString("r991", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r992() As String
            Get
                Return ResourceManager.GetString("r992", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r993() As String
            Get
                Return ResourceManager.GetString("r993", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r994() As String
            Get
                Return ResourceManager.GetString("r994", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r995() As String
            Get
                Return ResourceManager.GetString("r995", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r996() As String
            Get
                Return ResourceManager.GetString("r996", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r997() As String
            Get
                Return ResourceManager.GetString("r997", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r998() As String
            Get
                Return ResourceManager.GetString("r998", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property r999() As String
            Get
                Return ResourceManager.GetString("r999", resourceCulture)
            End Get
        End Property
        
    End Class
    
End Namespace
