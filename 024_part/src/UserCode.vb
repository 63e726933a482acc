Option Compare Text

Imports System.Globalization
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports Foxtable

''' <summary>
''' The public fields hold shared session and configuration values. Most helpers either format text
''' or run SQL through Foxtable's SQLCommand on a named connection.
''' </summary>
Public Module UserCode
    '重置系统用户
    Public _UserID As String
    ''' <summary>
    ''' Fields for the signed-in user. Sq, Quanxian and the record writers read _UserID and
    ''' _UserName, so those fields must be set before any of these calls.
    ''' </summary>
    Public _UserName As String
    Public _UserRole As String
    Public _UserGroup As String
    Public _UserGroupName As String
    Public _UserPassword As String
    Public _UserArea As String
    Public _UserPart As String
    Public _UserLev As String
    Public _UserIs As Boolean
    Public _UserType As String
    Public _UserLogtime As Date
    Public _初始加载权限 As String

    ''' <summary>
    ''' Declare binds each function to the export of the same name in termb.dll, which is loaded on
    ''' first call. If the DLL cannot be found, the call throws DllNotFoundException.
    ''' </summary>
    Declare Function CVR_InitComm Lib "termb.dll" (ByVal Port As Integer) As Integer
    Declare Function CVR_Authenticate Lib "termb.dll" () As Integer
    Declare Function CVR_Read_Content Lib "termb.dll" (ByVal Active As Integer) As Integer
    Declare Function CVR_CloseComm Lib "termb.dll" () As Integer
    ''' <summary>
    ''' OLE DB connection strings for SQL Server through the SQLOLEDB provider. Each one names a
    ''' server, a database and a login.
    ''' </summary>
    Public constryongyou As String = "Provider=SQLOLEDB;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=u8link;Initial Catalog=UFSystem;Data Source=192.168.11.7"
    Public u8set1 As String = "Provider=SQLOLEDB;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=u8link;Initial Catalog=UFDATA_001_2014;Data Source=10.0.1.45"
    Public u8set2 As String = "Provider=SQLOLEDB;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=u8link;Initial Catalog=UFDATA_002_2016;Data Source=10.0.1.45"
    Public u8set3 As String = "Provider=SQLOLEDB;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=u8link;Initial Catalog=UFDATA_996_2015;Data Source=10.0.1.45"
    Public constr1 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=hrtest_write;Initial Catalog=hrtest;Data Source=dbtest.example"
    Public kaoqin As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=sa;Initial Catalog=AccessData;Data Source=10.0.1.31"

    Public CCenter As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=OAReadfromJWM;Initial Catalog=JWMdatabaseCRM;Data Source=dbin.example,3433"
    Public 考勤机数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=sa;Initial Catalog=AccessData;Data Source=10.0.1.31"
    Public 考勤机数据源新 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=sa;Initial Catalog= scm_main;Data Source=10.0.1.31"
    Public 用友数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=ReadFromU81;Initial Catalog=UFDATA_001_2014;Data Source=10.0.1.45"
    Public 用友数据源全部 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=ReadFromU81;Initial Catalog=*数据库名称*;Data Source=10.0.1.45"
    Public OA数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=lygReadOnly;Initial Catalog=ecology;Data Source=172.31.1.5"

    Public 精武门最高数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=jwmadmin;Initial Catalog=JWMDatabaseCRM;Data Source=dbin.example,3433"

    Public 官网数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=hrtest_write;Initial Catalog=hrtest;Data Source=dbtest.example"

    Public 黑匣子数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=JWM;Initial Catalog=blackbox;Data Source=203.0.113.2"
    Public 德清智慧工厂数据源 As String = "Provider=SQLOLEDB.1;Password=YOUR_PASSWORD;Persist Security Info=True;User ID=factoryMonitorAdmin;Initial Catalog=factoryMonitor;Data Source=dbin.example,3433"

    '连接KEY配置
    Public WXCorpID As String = "YOUR_CORP_ID"

    Public WXSecret As String = "YOUR_SECRET"
    '6月份新加密钥（企业微信敏感信息）
    Public WXSecret_lyg As String = "YOUR_SECRET_LYG"
    Public WXSecret_lygtest As String = "YOUR_SECRET_LYG_TEST"

    '企业微信agentid
    Public WXAgentID_lyg As Integer = 12
    Public WXAgentID_lygtest As Integer = 1000009

    '旧琅琊阁生产服务器ip
    Public newLygIp As String = "172.29.1.71:8080"
    '德清新琅琊阁生产服务器ip
    Public newLygDevIp As String = "172.29.1.61:8080"
    '太极生产服务器ip
    Public taijiIp As String = "172.29.1.82:8080"
    Public taijiDevIp As String = "172.29.1.62:8080"

    '邮箱账号信息

    Public mailAccount As String = "notice@corp.example"
    Public mailPassword As String = "YOUR_MAIL_PASSWORD"
    Public mailHost As String = "mail.corp.example"
    Public companyMailHost As String = "mail.company.example"
    '公司邮箱 mailer@company.example 的密码，由运行机器的环境变量给出，不写在代码里
    Public companyMailerPassword As String = Environment.GetEnvironmentVariable("COMPANY_MAILER_PASSWORD")

    '员工密码(协作系统开通)的加密密匙，由运行机器的环境变量给出，与加密已存密码时的密匙相同
    Public staffPasswordKey1 As String = Environment.GetEnvironmentVariable("STAFF_PASSWORD_KEY1")
    ''' <summary>
    ''' Both keys are read from environment variables once, when the module is first used. A
    ''' variable that is not set leaves the field as Nothing.
    ''' </summary>
    Public staffPasswordKey2 As String = Environment.GetEnvironmentVariable("STAFF_PASSWORD_KEY2")

    '电子印章签章的加密密匙

    Public keyEncrypt1 As String = "YOUR_KEY_1"
    Public keyEncrypt2 As String = "YOUR_KEY_2"

    '格式转换文件访问密匙

    '优云 2
    '剑网 1
    '请注意 官网不可用优云
    Public YYWClient As String = "2"
    Public YYWSecret As String = "YOUR_YYW_SECRET"

    '月工作日时间

    Public guardWorkDaysPerMonth As Decimal = 20.67D

    '测试新的加密传递的url地址
    Public 四型测试地址 As String = "http://hr.corp.example/hr2/testnew"

    '新旧九型测试地址
    Public 九型测试地址 As String = "http://hr.corp.example/hr/testb"
    ''' <summary>
    ''' This is a connection name, not a connection string. The queries in this module that take no
    ''' server argument run on it.
    ''' </summary>
    Public DtSourceOne As String = "瓜道士数据源"
    ''' <summary>
    ''' The icon and the menu are created once, when the module is first used, and are shared for
    ''' the rest of the session.
    ''' </summary>
    Public nfi As New NotifyIcon
    Public cms As New ContextMenuStrip
    ''' <summary>
    ''' The single shared instance of ObjectForScriptingHelper.
    ''' </summary>
    Public jsHelper As New ObjectForScriptingHelper
    ''' <summary>
    ''' 获取文本的拼音
    ''' </summary>
    ''' <param name="Val">文本</param>
    Function GetPY(ByVal Val As String, Optional Initial As Boolean = False) As String
        ' With Initial set, only one initial letter per character is produced, through GetPY2's
        ' sort-order table. Otherwise each double-byte letter is converted to its full reading.
        Dim PyStr As String
        If Initial = True Then
            PyStr = GetPY2(Val)
        Else
            Dim PinYin As New System.Text.StringBuilder
            Dim tmpwords As String
            For Each l As Char In Val
                ' Under a double-byte ANSI code page, Asc returns a negative code for a
                ' double-byte character, so only such letters are sent to the converter. ASCII
                ' letters, digits and punctuation are copied as they are.
                If Char.IsLetter(l) AndAlso Asc(l) < 0 Then
                    ' A space goes before each double-byte letter unless nothing has been written
                    ' yet. Other characters are appended with no separator.
                    If PinYin.Length > 0 Then PinYin.Append(" "c)
                    tmpwords = Foxtable.chs2py.convert(l)
                    ' When the converter returns an empty string, the original character is kept,
                    ' so unknown characters survive in the output.
                    If tmpwords > "" Then
                        PinYin.Append(tmpwords)
                    Else
                        PinYin.Append(l)
                    End If
                Else
                    PinYin.Append(l)
                End If
            Next
            PyStr = PinYin.ToString
        End If

        Return PyStr
    End Function

    '由于历史原因，只能保留2字节中文
    Function GetPY2(ByVal strWords As String) As String
        ' Maps one character at a time through GetGbkX. Each character becomes exactly one
        ' character, so the output is as long as the input.
        Dim myStr As String, st As String = String.Empty
        Dim i As Int32

        For i = 0 To strWords.Length - 1
            myStr = strWords.Substring(i, 1)
            st &= GetGbkX(myStr)
        Next
        Return st
    End Function

    ''' <summary>
    ''' Picks an initial by comparing the character with a chain of boundary characters using
    ''' String.CompareTo, which follows the current culture's sort order. The first boundary the
    ''' character sorts below decides the letter.
    ''' </summary>
    Private Function GetGbkX(ByVal str As String) As String
        ' Anything that sorts before the first boundary is returned as it is.
        If str.CompareTo("吖") < 0 Then
            Return str
        End If
        If str.CompareTo("八") < 0 Then
            Return "A"
        End If
        If str.CompareTo("嚓") < 0 Then
            Return "B"
        End If
        If str.CompareTo("咑") < 0 Then
            Return "C"
        End If
        If str.CompareTo("妸") < 0 Then
            Return "D"
        End If
        If str.CompareTo("发") < 0 Then
            Return "E"
        End If
        If str.CompareTo("旮") < 0 Then
            Return "F"
        End If
        If str.CompareTo("铪") < 0 Then
            Return "G"
        End If
        ' No branch yields I, U or V: the ranges go straight from H to J and from T to W.
        If str.CompareTo("讥") < 0 Then
            Return "H"
        End If
        If str.CompareTo("咔") < 0 Then
            Return "J"
        End If
        If str.CompareTo("垃") < 0 Then
            Return "K"
        End If
        If str.CompareTo("嘸") < 0 Then
            Return "L"
        End If
        If str.CompareTo("拏") < 0 Then
            Return "M"
        End If
        If str.CompareTo("噢") < 0 Then
            Return "N"
        End If
        If str.CompareTo("妑") < 0 Then
            Return "O"
        End If
        If str.CompareTo("七") < 0 Then
            Return "P"
        End If
        If str.CompareTo("亽") < 0 Then
            Return "Q"
        End If
        If str.CompareTo("仨") < 0 Then
            Return "R"
        End If
        If str.CompareTo("他") < 0 Then
            Return "S"
        End If
        If str.CompareTo("哇") < 0 Then
            Return "T"
        End If
        If str.CompareTo("夕") < 0 Then
            Return "W"
        End If
        If str.CompareTo("丫") < 0 Then
            Return "X"
        End If
        If str.CompareTo("帀") < 0 Then
            Return "Y"
        End If
        If str.CompareTo("咗") < 0 Then
            Return "Z"
        End If
        ' A character that sorts at or after the last boundary is also returned unchanged.
        Return str
    End Function

    ''' <summary>
    ''' 将小数化为分数
    ''' </summary>
    ''' <param name="V">浮点数值</param>
    ''' <param name="Precision">精度</param>
    Function Fract(ByVal V As Double, Optional ByVal Precision As Double = 0.001) As String
        ' Expands V as a continued fraction. Each pass takes the integer part a and keeps the
        ' fractional rest in d, then advances the convergent a0/b with numerator = a1*a + a2 and
        ' denominator = b1*a + b2. At most 31 passes run.
        Dim i As Long = 30 '最大循环次数
        Dim e As Double = 0.000001    '阈值
        Dim d As Double = V
        ' a1/b1 and a2/b2 hold the previous two convergents. The seeds 1/0 and 0/1 make the first
        ' pass yield a/1.
        Dim a0 As Long, a1 As Long = 1, a2 As Long = 0
        Dim b1 As Long = 0, b2 As Long = 1
        Dim a As Long
        Dim b As Long
        For j As Long = 0 To i
            a = Floor(d)
            d -= a
            a0 = a1 * a + a2
            b = b1 * a + b2
            a2 = a1
            b2 = b1
            a1 = a0
            b1 = b
            '目前项已经为0了，已不再精确（0没有倒数）
            If d < e Then Exit For
            ' Stops once the convergent is within Precision of V. Trace for 0.75: the passes give
            ' 0/1, then 1/1, then 3/4 with d reaching 0, so "3/4" is returned.
            If System.Math.Abs(V - a0 / b) < Precision Then Exit For
            '取倒数
            d = 1 / d
        Next
        ' The result is always numerator/denominator text, so 2 becomes "2/1". Because Floor
        ' rounds down, the sign stays on the numerator: -0.5 gives "-1/2".
        Return a0 & "/" & b
    End Function


    '身份证编码自动读取生日
    Function ReadBirthDay(ByVal strNo As String) As DateTime
        ' Returns the default Date value when the number is neither 15 nor 18 characters long, or
        ' when its date digits do not form a valid date.
        Dim Dts() As String
        Dim Dtp As DateTime
        If Len(strNo) = 15 Then
            ' A 15-character number holds a two-digit year at positions 7–8, the month at 9–10 and
            ' the day at 11–12. Date.Parse picks the century from the culture's two-digit-year
            ' rule.
            Dts = {Mid(strNo, 7, 2), "-", Mid(strNo, 9, 2), "-", Mid(strNo, 11, 2)}
            If IsDate(String.Concat(Dts)) Then
                Dts = {Mid(strNo, 7, 2), "-", Mid(strNo, 9, 2), "-", Mid(strNo, 11, 2)}
                Dtp = Date.Parse(String.Concat(Dts))
            End If
        ElseIf Len(strNo) = 18 Then
            ' An 18-character number holds a four-digit year at positions 7–10, the month at 11–12
            ' and the day at 13–14.
            Dts = {Mid(strNo, 7, 4), "-", Mid(strNo, 11, 2), "-", Mid(strNo, 13, 2)}
            If IsDate(String.Concat(Dts)) Then
                Dts = {Mid(strNo, 7, 4), "-", Mid(strNo, 11, 2), "-", Mid(strNo, 13, 2)}
                Dtp = Date.Parse(String.Concat(Dts))
            End If
        End If
        ' A parsed birthday later than today is moved back a century. This catches two-digit years
        ' that Date.Parse placed in the coming years. The default value is earlier than today and
        ' is left alone.
        If Dtp > Date.Today Then Dtp = Dtp.AddYears(-100)
        Return Dtp
    End Function
    '身份证编码检查尾数
    Function ValidPIN(ByVal Pin As String) As Boolean
        ' Only 18-character numbers can pass; 15-character ones return False.
        If (Pin.Length <> 18) Then
            Return False
        End If
        ' Each of the first 17 characters must be a digit, because CInt throws on anything else.
        ' Their weighted sum modulo 11 indexes the string d, and the character found there must
        ' equal the 18th character.
        Dim t As Integer() = New Integer(16) {7, 9, 10, 5, 8, 4, 2, 1, 6, 3, 7, 9, 10, 5, 8, 4, 2}
        Dim d As String = "10X98765432"
        Dim r As String
        Dim s As Integer = 0
        For i As Integer = 0 To 16
            r = CStr(Pin.Chars(i))
            s += CInt(r) * t(i)
        Next
        s = s Mod 11
        ' Worked case: a weighted sum of 35 gives 35 Mod 11 = 2, so the last character must be
        ' "X".
        Return (d.Chars(s) = Pin.Chars(17))
    End Function

    ''' <summary>
    ''' Answers only when the embedded date is valid under the same layout ReadBirthDay uses. The
    ''' gender digit is the last character of a 15-character number and the 17th of an 18-character
    ''' one: even means 女 and odd means 男.
    ''' </summary>
    Function ReadSex(ByVal strNo As String) As String
        Dim Dts() As String
        If Len(strNo) = 15 Then
            Dts = {Mid(strNo, 7, 2), "-", Mid(strNo, 9, 2), "-", Mid(strNo, 11, 2)}
            ' Integer.Parse throws if the chosen character is not a digit.
            If IsDate(String.Concat(Dts)) Then Return IIf((Integer.Parse(Right(strNo, 1)) Mod 2 = 0), "女", "男").ToString
        ElseIf Len(strNo) = 18 Then
            Dts = {Mid(strNo, 7, 4), "-", Mid(strNo, 11, 2), "-", Mid(strNo, 13, 2)}
            If IsDate(String.Concat(Dts)) Then Return IIf((Integer.Parse(Mid(strNo, 17, 1)) Mod 2 = 0), "女", "男").ToString
        End If
        ' Returned for lengths other than 15 or 18, and for numbers whose date part is not a valid
        ' date.
        Return ""
    End Function

    ''' <summary>
    ''' 返回大写汉字的日期
    ''' </summary>
    ''' <param name="dt">日期</param>
    Function CUDate(ByVal dt As Date) As String
        ' Delegates to CDateVal with the formal numerals. CDateVal indexes the string by value, so
        ' index 0 is zero and index 10 is ten.
        Return CDateVal(dt, "零壹贰叁肆伍陆柒捌玖拾")
    End Function

    ''' <summary>
    ''' 返回小写汉字的日期
    ''' </summary>
    ''' <param name="dt">日期</param>
    Function CLDate(ByVal dt As Date) As String
        ' Same layout as CUDate with everyday numerals; for example, day 25 becomes 二十五 followed
        ' by 日.
        Return CDateVal(dt, "○一二三四五六七八九十")
    End Function

    ''' <summary>
    ''' 返回简体汉字的日期-YYYY年MM月DD日
    ''' </summary>
    ''' <param name="dt">日期</param>
    Function CCDate(ByVal dt As Date)
        ' Unlike CDateVal, months and days below 10 get a leading 零 and tens are written as 壹拾, so
        ' month 3 gives 零叁 and month 11 gives 壹拾壹. No return type is declared, so callers receive
        ' the text as Object.
        Dim Numbers As String = "零壹贰叁肆伍陆柒捌玖拾"
        Dim curVal As Integer, y As Integer = dt.Year, m As Integer = dt.Month, d As Integer = dt.Day
        Dim YearVal As String, MonthVal As String = "", DayVal As String = ""
        Dim ByteVal As String

        YearVal = ""
        ' The year is spelled digit by digit, with no place units.
        For Each ByteVal In y.ToString
            curVal = Integer.Parse(ByteVal)
            YearVal += Numbers.Chars(curVal)
        Next

        '月份处理
        If m < 10 Then
            MonthVal = "零" + Numbers.Chars(m)
        ElseIf m = 10 Then
            MonthVal = "壹拾"
        Else
            MonthVal = "壹拾" + Numbers.Chars(m Mod 10)
        End If

        '日期处理
        If d < 10 Then
            DayVal = "零" + Numbers.Chars(d)
        ElseIf d < 10 Then
            DayVal = "零" + Numbers.Chars(10)
        Else
            ' For days 10–31, Mid takes the tens numeral (Mid is 1-based, hence the +1) and puts
            ' it before 拾. A non-zero unit follows, so day 20 gives 贰拾 and day 31 gives 叁拾壹.
            DayVal = Mid(Numbers, d \ 10 + 1, 1) + "拾"
            If d Mod 10 > 0 Then
                DayVal += Mid(Numbers, d Mod 10 + 1, 1)
            End If
        End If
        Return (YearVal + "年" + MonthVal + "月" + DayVal + "日")
    End Function

    '返回汉字大小写汉字的日期-YYYY年MM月DD日
    Private Function CDateVal(ByVal dt As Date, ByVal Numbers As String) As String
        ' Shared by CUDate and CLDate. Numbers must hold eleven characters for 0 to 10, and each
        ' part of the date is built by indexing into it.
        Dim curVal As Integer, y As Integer = dt.Year, m As Integer = dt.Month, d As Integer = dt.Day
        Dim YearVal As String, MonthVal As String = "", DayVal As String = ""
        Dim ByteVal As String

        YearVal = ""
        ' Each year digit becomes its numeral, with no place units.
        For Each ByteVal In y.ToString
            curVal = Integer.Parse(ByteVal)
            YearVal += Numbers.Chars(curVal)
        Next

        '月份处理-需要检讨m>10
        If m < 10 Then
            MonthVal = Numbers.Chars(m)
        ElseIf m = 10 Then
            MonthVal = Numbers.Chars(10)
        Else
            ' Months 11 and 12 are written as the ten numeral followed by the unit numeral.
            MonthVal = Numbers.Chars(10) + Numbers.Chars(m Mod 10)
        End If

        '日期处理
        If d < 10 Then
            DayVal = Numbers.Chars(d)
        Else
            ' Days 10–19 start with the ten numeral alone, while days 20–31 put the tens numeral
            ' before it. A non-zero unit follows, so with CLDate's numerals 10 gives 十 and 30
            ' gives 三十.
            If d \ 10 = 1 Then
                DayVal = Numbers.Chars(10)
            Else
                DayVal = Numbers.Chars(d \ 10) + Numbers.Chars(10)
            End If
            If d Mod 10 > 0 Then
                DayVal += Numbers.Chars(d Mod 10)
            End If
        End If
        Return (YearVal + "年" + MonthVal + "月" + DayVal + "日")
    End Function
    ''' <summary>
    '''  获取小数点位置无小数点
    '''  Position：小数点正数依次取整数A222A222.A111A111左边依次取222	0 1 2	负数取依次取小数
    '''  <param name="Str">字符串</param>
    '''  <param name="Position">小数位 </param>
    '''  <param name="Symbol">无小数点符号 </param>
    ''' </summary>
    Function GetDigit(ByVal Str As String, ByVal Position As Int32, Optional ByVal Symbol As Char = "￥"c) As Char
        ' Empty input yields Nothing, which as a Char is the null character.
        If Str = "" Then Return Nothing
        ' Positions count from the decimal point: 0 is the units digit, 1 the tens and so on, and
        ' -1 is the first decimal place. For "123.45", position 0 gives '3', 2 gives '1', 3 gives
        ' Symbol, 4 gives Nothing, -1 gives '4' and -3 gives '0'.
        Dim ch() As Char = {"."c}, ds() As String = Nothing
        ds = Str.Split(ch)
        If ds(0).Length > 0 And Position >= 0 Then
            ' The integer part is reversed so that the position indexes it directly.
            ds(0) = StrReverse(ds(0))
            If ds(0).Length > Position Then
                Return ds(0)(Position)
            ElseIf ds(0).Length = Position Then
                ' The slot just past the highest digit returns Symbol, the currency mark by
                ' default. Slots further left return Nothing.
                Return Symbol
            Else
                Return Nothing
            End If
        ElseIf ds.Length > 1 And Position < 0 Then
            If ds(1).Length >= Abs(Position) Then
                Return ds(1)(Abs(Position) - 1)
            Else
                ' Decimal places beyond the end of the fraction read as '0'.
                Return "0"c
            End If
        ElseIf Position < 0 Then
            ' A negative position on a number with no decimal point also gives '0'.
            Return "0"c
        Else
            ' A non-negative position with an empty integer part, as in ".5", gives Nothing.
            Return Nothing
        End If
    End Function

    '''  <summary>
    ''' 自动转换中文数字中文
    ''' </summary>
    Function CCNumber(ByVal ValStr As String) As String
        ' Non-numeric text comes back unchanged. Numbers are spelled by CUNumber, and values from
        ' 1 to 9 get a leading 零, so "7" becomes 零柒.
        If IsNumeric(ValStr) Then
            ' CLng is used only for the 1–9 test and rounds fractions. So "9.6" counts as 10 and
            ' gets no 零, while CUNumber still spells it as 玖点陆.
            Dim Val As Long = CLng(ValStr)
            CCNumber = CUNumber(ValStr)
            If Val > 0 And Val < 10 Then CCNumber = "零" + CCNumber
        Else
            Return ValStr
        End If
    End Function

    '''  <summary>
    ''' 将十进制数转换为中文大写金额
    '''  Call：
    '''  CUNumeric："1001.123"
    '''  <param name="Str">数字 </param>
    '''  </summary>
    Public Function CUMoney(ByVal str As String) As String
        ' A Nothing argument returns Nothing.
        If str Is Nothing Then
            Exit Function
        End If

        Dim ch() As Char = {"."c}, ds() As String = Nothing, r As String
        ds = str.Split(ch)
        ' Only the parts before and after the first point are used. A missing or zero fraction
        ' ends with 元整, so "12.00" gives 壹拾贰元整.
        If ds.Length = 1 OrElse Val(ds(1)) = 0 Then
            Return CUNumber(ds(0)) + "元整"
        Else
            r = CUNumber(ds(0)) + "元"
            ' ConvertXiaoShu reads at most two fraction digits. "1001.5" gives 壹仟零壹元伍角整, and
            ' "0.05" gives 零元零伍分.
            r += ConvertXiaoShu(ds(1))
            Return r
        End If
    End Function

    ''' <summary>
    ''' 将十进制数字转换为大写汉字，包括小数
    ''' </summary>
    ''' <param name="ValStr">数字,如"56897.125"</param>
    ''' <example>
    ''' CUNumber(ValStr:="56897.56")
    ''' </example>
    Function CUNumber(ByVal ValStr As String) As String
        ' Works in three stages. First the integer part is cut into four-digit groups from the
        ' right. Each group is spelled by ConvertThousand and followed by 万, 亿 or 兆, with a 零
        ' where zeros fall between groups. Finally the fraction is read digit by digit after 点.
        Dim strTemp As String = "", lngVal As Long, Sval As String = "", PriStr As String = "", Gval As String = "", ps As String = "", curVal As Integer
        Dim d As String = "万亿兆"

        '去掉末尾的小数点
        ValStr = ValStr.TrimEnd("."c)

        ' Text that is not numeric returns an empty string, and a zero value returns 零 before
        ' anything else runs.
        If Not IsNumeric(ValStr) Then
            Return ""
        Else
            If Val(ValStr) = 0 Then Return "零"
        End If

        '截取整数
        lngVal = Floor(Val(ValStr))
        '截取小数
        If ValStr.IndexOf(".") >= 0 Then
            ' strTemp keeps the fraction digits as text, so their leading zeros are not lost.
            strTemp = ValStr.Substring(ValStr.IndexOf("."c) + 1)
        End If

        '1234567890.000 strTemp="000" ,Val=1234567890
        If lngVal > 0 Then
            If lngVal = 0 Then
                Return "零"
            Else
                ' A negative integer part skips this block, so "-5" gives an empty result. The
                ' loop handles at most four groups, so only the lowest 16 integer digits are
                ' spelled.
                ValStr = lngVal.ToString
                '四位一段进行处理[4,3,2,1]
                For curVal = 1 To 4
                    ps = Right(ValStr, 4)
                    ' Parsing and reprinting drops the group's leading zeros, so "0005" becomes
                    ' "5" and ConvertThousand sees only significant digits.
                    lngVal = Long.Parse(ps)
                    ps = lngVal.ToString

                    If curVal = 1 Then
                        PriStr = ConvertThousand(ps)
                    Else
                        Gval = ""
                        If lngVal > 0 Then
                            ' d.Chars(curVal - 2) gives 万 for the second group, 亿 for the third
                            ' and 兆 for the fourth. A group that is all zeros adds no unit.
                            Gval = ConvertThousand(ps) + d.Chars(curVal - 2)
                        End If
                        If PriStr > "" Then
                            ' Sval is the previous, lower group after its zeros were dropped.
                            ' Fewer than four digits means that group had leading zeros, so a 零
                            ' joins the two groups. Trace for 120005: the low group "0005" gives 伍
                            ' with Sval "5", the next group 12 gives 壹拾贰万, and the result is
                            ' 壹拾贰万零伍.
                            If lngVal = 0 OrElse Sval.Length < 4 Then
                                PriStr = Gval + "零" + PriStr
                            ElseIf Not ps.EndsWith("0") Then
                                PriStr = Gval + PriStr
                            Else
                                PriStr = Gval + "零" + PriStr
                            End If
                        Else
                            '第一次调用如果为空就赋值
                            PriStr = Gval
                        End If
                    End If

                    Sval = ps
                    ' Stops once the remaining digits fit in the group just processed.
                    If ValStr.Length <= 4 Then Exit For
                    ValStr = ValStr.Substring(0, ValStr.Length - 4)
                Next
                ' Two passes collapse runs of up to four 零, left by empty groups, into one.
                PriStr = PriStr.Replace("零零", "零")
                PriStr = PriStr.Replace("零零", "零")
            End If
        End If

        '小数点处理
        If strTemp > "" Then
            '小数
            If PriStr = "" Then
                ' When there is no integer text, as for "0.5", the result starts with 零点, giving
                ' 零点伍.
                PriStr = "零点"
            Else
                PriStr += "点"
            End If
            '处理零的个数[000][00][0]
            Dim zval As Int32 = strTemp.Length - strTemp.TrimStart("0"c).Length
            ' zval counts the fraction's leading zeros. PadLeft on the one-character 零 produces
            ' exactly that many, so "3.05" gives 叁点零伍.
            If zval > 0 Then
                PriStr += "零".PadLeft(zval, "零"c)
            End If
            ' The digits after the leading zeros are converted to an Int32 and spelled one by one
            ' by CUNUM, so they must fit in Int32. A fraction of only zeros, as in "3.00", ends as
            ' 叁点零零.
            If zval < strTemp.Length Then PriStr += CUNUM(CType(strTemp, Integer))
        End If
        Return PriStr
    End Function
    '''  <summary>
    ''' 获取十进制数转换为大写汉字
    ''' </summary>
    ''' <param name="x">数字,0-9</param>
    Function CUDigit(ByVal x As Char) As String
        ' Returns Nothing for a non-digit; the digits 0 to 9 map to the formal numerals used in
        ' amounts.
        If Not IsNumeric(x) Then
            Return Nothing
        Else
            Dim m As String = ""
            Select Case x
                Case "1"c
                    m = "壹"
                Case "2"c
                    m = "贰"
                Case "3"c
                    m = "叁"
                Case "4"c
                    m = "肆"
                Case "5"c
                    m = "伍"
                Case "6"c
                    m = "陆"
                Case "7"c
                    m = "柒"
                Case "8"c
                    m = "捌"
                Case "9"c
                    m = "玖"
                Case "0"c
                    m = "零"
            End Select
            Return m
        End If
    End Function

    ''' <summary>
    ''' Spells a group of one to four digits with no leading zeros. It walks from the units upward
    ''' and prefixes each place. A zero adds 零 only when something has already been written to its
    ''' right, and adjacent 零 are merged, so "1001" gives 壹仟零壹 and "1010" gives 壹仟零壹拾.
    ''' </summary>
    Private Function ConvertThousand(ByVal StrVal As String) As String
        StrVal = StrReverse(StrVal)
        Dim len As Integer = StrVal.Length, t As String = ""
        Dim r As Char
        For i As Integer = 0 To len - 1
            r = StrVal(i)
            Select Case i
                Case 0
                    If Val(r) > 0 Then t = CUDigit(StrVal(i))
                Case 1
                    If Val(r) > 0 Then
                        t = CUDigit(StrVal(i)) + "拾" + t
                    ElseIf t > "" Then
                        t = "零" + t
                    End If
                Case 2
                    If Val(r) > 0 Then
                        t = CUDigit(StrVal(i)) + "佰" + t
                    ElseIf t > "" Then
                        t = "零" + t
                    End If
                Case 3
                    ' The thousands digit is written without a zero test, because callers pass
                    ' groups with their leading zeros removed.
                    t = CUDigit(StrVal(i)) + "仟" + t
            End Select
            t = t.Replace("零零", "零")
        Next

        Return t
    End Function

    ''' <summary>
    ''' Turns the first one or two fraction digits into 角 and 分; any further digits are ignored. "5"
    ''' gives 伍角整, "50" gives 伍角 once the zero 分 is dropped, and "05" gives 零伍分.
    ''' </summary>
    Private Function ConvertXiaoShu(ByVal str As String) As String
        Dim m As Integer = str.Length, r As String
        If m = 1 Then
            r = CUDigit(str(0)) + "角整"
            Return r
        Else
            r = CUDigit(str(0)) + "角"
            r += CUDigit(str(1)) + "分"
            r = r.Replace("零分", "")
            r = r.Replace("零角", "零")
            Return r
        End If
    End Function

    ' Converts a whole number of up to 16 digits into English text.
    Public Function EUNumber(ByVal MyNumber As String) As String

        ' Place is indexed by the three-digit group number, counting from the right. Slot 1 stays
        ' Nothing, so the lowest group gets no scale word.
        Dim Place(9) As String, count As Integer
        Place(2) = " Thousand "
        Place(3) = " Million "
        Place(4) = " Billion "
        Place(5) = " Trillion "
        Place(6) = " Quadrillion "

        Dim bignumber As String
        EUNumber = ""

        ' The length is checked on the raw text, before trimming. An over-long value shows a
        ' message box and returns an empty string.
        If MyNumber.Length > 16 Then
            MessageBox.Show("EUNumber不能转换超过16个有效数字的整数！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return ""
        Else
            '判断数字是否有效
            Dim MyLong As Long = 0
            If Long.TryParse(MyNumber.Trim, MyLong) Then
                ' Reprinting the parsed Long drops leading zeros and surrounding spaces. Text that
                ' does not parse as a Long returns an empty string.
                MyNumber = Long.Parse(MyNumber.Trim).ToString
            Else
                Return ""
            End If

            ' Loop through the number if more than three digits
            count = 1
            ' Peels three digits at a time from the right and puts each new group in front. For
            ' 1234567 this gives Five Hundred And Sixty Seven, then Two Hundred And Thirty Four
            ' with Thousand, then One with Million.
            Do While MyNumber <> ""
                ' Convert the last three digits of the number to English text
                bignumber = ConvertHundreds(Right(MyNumber, 3))
                ' An all-zero group adds nothing, so 1000005 has no Thousand part, and zero itself
                ' returns an empty string.
                If bignumber <> "" Then
                    EUNumber = bignumber + Place(count) + EUNumber
                End If
                If Len(MyNumber) > 3 Then
                    ' Remove the last three digits from the number, then continue
                    MyNumber = Left(MyNumber, Len(MyNumber) - 3)
                Else
                    MyNumber = ""
                End If
                count = count + 1
            Loop
            Return EUNumber
        End If

    End Function
    ' Converts an amount into English dollar and cent text.
    Public Function EUMoney(ByVal MyNumber As String) As String
        Dim Dollars As String, Cents As String, TheCents As String
        EUMoney = ""
        MyNumber = Trim(MyNumber)
        ' InStr is 1-based, so decimalplace is the position of the first point, or 0 when there is
        ' none.
        Dim decimalplace As Integer = InStr(MyNumber, ".")
        If decimalplace > 0 Then
            ' Convert cents and set MyNumber to dollar amount
            TheCents = Left(Mid(MyNumber, decimalplace + 1) & "00", 2)
            EUMoney = ConvertTens(TheCents)
            ' The dollar text is whatever precedes the point.
            MyNumber = Trim(Left(MyNumber, decimalplace - 1))
        End If
        Dollars = EUNumber(MyNumber)

        ' A single dollar or cent gets the singular word. "1.01" gives One Dollar And One Cent,
        ' and "12.05" gives Twelve Dollars And Five Cents.
        Select Case Dollars
            Case ""
                Dollars = ""
            Case "One"
                Dollars = "One Dollar"
            Case Else
                Dollars = Dollars + " Dollars"
        End Select

        Select Case EUMoney
            Case ""
                EUMoney = ""
            Case "One"
                EUMoney = "One Cent"
            Case Else
                EUMoney = EUMoney + " Cents"
        End Select

        ' And joins the parts only when both exist, so "0.25" gives Twenty Five Cents alone.
        If Dollars > "" And EUMoney > "" Then
            Cents = Dollars + " And " + EUMoney
            Return Cents
        Else
            Cents = Dollars + EUMoney
            Return Cents
        End If

    End Function

    ' Converts a number from 100 to 999 into text
    Private Function ConvertHundreds(ByVal MyNumber As String) As String
        Dim Result As String = "" ' Holds temporary value
        ' Exit if there is nothing to convert
        If Val(MyNumber) = 0 Then
            ConvertHundreds = ""
            Exit Function
        End If

        ' Append leading zeros to number
        MyNumber = Right("000" & MyNumber, 3)

        ' Do we have a hundreds place digit to convert?
        If Left(MyNumber, 1) <> "0" Then
            ' A hundreds digit adds Hundred, and And follows only when the last two digits are not
            ' 00. So 105 gives One Hundred And Five and 300 gives Three Hundred.
            Result = ConvertDigit(Left(MyNumber, 1)) + " Hundred "
            If Mid(MyNumber, 2) <> "00" Then
                Result = Result + "And "
            End If
        End If
        ' When the tens digit is zero, only the units digit is spelled, by ConvertDigit; otherwise
        ' ConvertTens handles both digits.
        If Mid(MyNumber, 2, 1) <> "0" Then
            Result = Result + ConvertTens(Mid(MyNumber, 2))
        Else
            Result = Result + ConvertDigit(Mid(MyNumber, 3))
        End If

        ' Trim removes the trailing space left by Hundred or by a tens word such as Thirty.
        ConvertHundreds = Trim(Result)
    End Function

    ' Converts a number from 10 to 99 into text.
    Private Function ConvertTens(ByVal MyTens As String) As String
        ' The first character picks the branch. A 1 uses the teen words, 2–9 give a tens word plus
        ' the units digit, and 0 leaves only the units digit, as happens for cents such as "05".
        Dim Result As String = ""
        ' Is value between 10 and 19?
        If Val(Left(MyTens, 1)) = 1 Then
            Select Case Val(MyTens)
                Case 10 : Result = "Ten"
                Case 11 : Result = "Eleven"
                Case 12 : Result = "Twelve"
                Case 13 : Result = "Thirteen"
                Case 14 : Result = "Fourteen"
                Case 15 : Result = "Fifteen"
                Case 16 : Result = "Sixteen"
                Case 17 : Result = "Seventeen"
                Case 18 : Result = "Eighteen"
                Case 19 : Result = "Nineteen"
            End Select
        Else ' .. otherwise it's between 20 and 99.
            Select Case Val(Left(MyTens, 1))
                Case 2 : Result = "Twenty "
                Case 3 : Result = "Thirty "
                Case 4 : Result = "Forty "
                Case 5 : Result = "Fifty "
                Case 6 : Result = "Sixty "
                Case 7 : Result = "Seventy "
                Case 8 : Result = "Eighty "
                Case 9 : Result = "Ninety "
            End Select
            Result = Result + ConvertDigit(Right(MyTens, 1))
        End If

        ConvertTens = Result
    End Function

    ' Converts a number from 1 to 9 into text.
    Private Function ConvertDigit(ByVal MyDigit As String) As String

        ' Val reads the digit. Zero or any other value gives an empty string, which is how zero
        ' units disappear from the callers' text.
        Select Case Val(MyDigit)
            Case 1 : ConvertDigit = "One"
            Case 2 : ConvertDigit = "Two"
            Case 3 : ConvertDigit = "Three"
            Case 4 : ConvertDigit = "Four"
            Case 5 : ConvertDigit = "Five"
            Case 6 : ConvertDigit = "Six"
            Case 7 : ConvertDigit = "Seven"
            Case 8 : ConvertDigit = "Eight"
            Case 9 : ConvertDigit = "Nine"
            Case Else : ConvertDigit = ""
        End Select
    End Function

    ''' <summary>
    ''' 转全角
    ''' </summary>
    ''' <param name="Val">文本</param>
    Function StrToWide(ByVal Val As String) As String
        Return (StrConv(Val, VbStrConv.Wide))
    End Function

    ''' <summary>
    ''' 转半角
    ''' </summary>
    ''' <param name="Val">文本</param>
    Function StrToNarrow(ByVal Val As String) As String
        Return (StrConv(Val, VbStrConv.Narrow))
    End Function

    ''' <summary>
    ''' 转简体
    ''' </summary>
    ''' <param name="Val">文本 </param>
    Function StrToSimplified(ByVal Val As String) As String
        Return (StrConv(Val, VbStrConv.SimplifiedChinese))
    End Function

    ''' <summary>
    ''' 转繁体
    ''' </summary>
    ''' <param name="Val">文本 </param>
    Function StrToTraditional(ByVal Val As String) As String
        Return (StrConv(Val, VbStrConv.TraditionalChinese))
    End Function

    Function StrToTitleCase(val As String) As String
        '定义一个TextInfo对象调用其ToTitleCase方法 
        Dim oTexeInfo As TextInfo = Thread.CurrentThread.CurrentCulture.TextInfo

        ' ToTitleCase follows the current thread's culture and leaves words written entirely in
        ' capitals unchanged, so "ABC def" becomes "ABC Def".
        Dim s As String = oTexeInfo.ToTitleCase(val)
        Return s
    End Function

    Function DecToBin(ByVal Dec As Int64) As String
        Dim strOutput As String = ""

        ' Builds the digits by repeated division by 2, prepending each remainder. 6 gives "110",
        ' while 0 and negative values give an empty string.
        Do While Dec > 0
            strOutput = Dec Mod 2 & strOutput
            Dec = Dec \ 2
        Loop

        Return strOutput
    End Function

    Function DecToHex(ByVal Dec As Int64) As String
        ' Hex writes negative values in 16-digit two's-complement form; Oct does the same in
        ' DecToOct.
        Return Hex(Dec)
    End Function

    Function DecToOct(ByVal Dec As Int64) As String
        Return Oct(Dec)
    End Function

    Function HexToDec(ByVal Val As String) As Int64
        ' Convert.ToInt64 with a base accepts only digits of that base and throws FormatException
        ' otherwise; the same holds in OctToDec and BinToDec.
        Return Convert.ToInt64(Val, 16)
    End Function

    Function OctToDec(ByVal Val As String) As Int64
        Return Convert.ToInt64(Val, 8)
    End Function

    Function BinToDec(ByVal Val As String) As Int64
        Return Convert.ToInt64(Val, 2)
    End Function

    '''  <summary>
    ''' 将十进制数转换为中文小写/大写
    '''  <param name="val">数字 </param>
    '''  </summary>
    Public Function CUNUM(ByVal val As Int32) As String
        ' Spells each decimal digit with no place units, so 305 gives 叁零伍. A digit indexes at most
        ' position 9, so the trailing ten numeral is never used, and a negative value fails on the
        ' minus sign.
        Dim Str As String = val.ToString, numerals As String = "零壹贰叁肆伍陆柒捌玖拾", r As String = ""
        For Each l As Char In Str
            r += numerals.Chars(Int32.Parse(l))
        Next
        Return r
    End Function

    Public Function CLNUM(ByVal val As Int32) As String
        ' Same digit-by-digit mapping as CUNUM with everyday numerals, so 305 gives 三零五.
        Dim Str As String = val.ToString, numerals As String = "零一二三四五六七八九十", r As String = ""
        For Each l As Char In Str
            r += numerals.Chars(Int32.Parse(l))
        Next
        Return r
    End Function

    '''  <summary>
    ''' 计算两日期之差，为月和日
    ''' </summary>
    ''' <param name="dt1">日期 </param>
    ''' <param name="dt2">日期 </param>
    ''' <param name="y">年 </param> 
    ''' <param name="m">月 </param>
    ''' <param name="d">日 </param>
    Public Sub DateYMD(ByVal dt1 As Date, ByVal dt2 As Date, ByRef y As Int32, ByRef m As Int32, ByRef d As Int32)
        ' Swaps the arguments when needed, so the difference is never negative.
        Dim TempDate As Date
        If dt1 > dt2 Then
            TempDate = dt1
            dt1 = dt2
            dt2 = TempDate
        End If

        ' Starts from the raw year and month differences and backs off whenever adding them to dt1
        ' overshoots dt2. AddMonths clamps to the last day of shorter months.
        y = dt2.Year - dt1.Year
        m = dt2.Month - dt1.Month
        ' If the whole years already pass dt2, one year is traded for 12 months.
        If dt1.AddMonths(y * 12) > dt2 Then
            y -= 1
            m += 12
        End If

        If dt1.AddMonths(y * 12 + m) > dt2 Then
            m -= 1
        End If

        ' d is the day count from the last full month to dt2. From the 20th of one month to the
        ' 5th two months later, with a 30-day month between, the result is 0 years, 1 month and 15
        ' days.
        TempDate = dt1.AddMonths(y * 12 + m)
        ' TotalDays includes the time of day, and assigning it to an Int32 rounds to a whole day.
        d = (dt2 - TempDate).TotalDays
    End Sub

    Public Sub Method_1()
    End Sub

    Public Sub Method_2()
    End Sub

    Public Sub Method_3()
    End Sub

    '''  <summary>
    ''' GA encodeURI
    '''  </summary>
    '''  <Param name="strText">字串</param>
    Public Function encodeURI(ByVal strText As String) As String
        Dim sRtvl As String = ""
        ' Runs JavaScript's encodeURIComponent through the script control COM object, so that
        ' Windows component must be available to this process.
        Dim ScriptControl = CreateObject("msscriptcontrol.scriptcontrol", "")
        ScriptControl.Language = "JavaScript"
        ' The text is escaped to sit inside a single-quoted JavaScript literal. Backslashes are
        ' doubled first, so the backslashes added by the later replacements are not doubled again.
        Dim jsText As String = Replace(strText, "\", "\\")
        jsText = Replace(jsText, "'", "\'")
        jsText = Replace(jsText, vbCr, "\r")
        jsText = Replace(jsText, vbLf, "\n")
        ' U+2028 and U+2029 end a line inside a JavaScript string literal just as CR and LF do, so
        ' they are escaped too.
        jsText = Replace(jsText, ChrW(&H2028), "\u2028")
        jsText = Replace(jsText, ChrW(&H2029), "\u2029")
        sRtvl = ScriptControl.Eval("encodeURIComponent('" + jsText + "');")
        ScriptControl = Nothing
        Return sRtvl
    End Function
    '''  <summary>
    ''' Md5计算
    ''' </summary>
    '''  <param name="strSource">原始密码</param>
    '''  <param name="Code">位数16/32</param>
    Function MD5(ByVal strSource As String, ByVal Code As Int16) As String
        Dim oMD5 As HashAlgorithm
        oMD5 = CType(CryptoConfig.CreateFromName("MD5"), HashAlgorithm)

        ' ASCIIEncoding turns each non-ASCII character into '?' before hashing.
        Dim b1 As Byte() = New ASCIIEncoding().GetBytes(strSource)
        Dim b As Byte() = oMD5.ComputeHash(b1)
        Dim i As Int32
        Dim s As String = ""
        Select Case Code
            Case 16
                ' The 16-character form is the middle of the 32-character hex digest, taken from
                ' bytes 4 to 11.
                For i = 4 To 11
                    ' Hex drops leading zeros, so each byte is padded to two lowercase digits.
                    s += ((Hex(b(i))).PadLeft(2, "0")).ToLower()
                Next
            Case 32
                For i = 0 To 15
                    s += ((Hex(b(i))).PadLeft(2, "0")).ToLower()
                Next
            ' Any Code other than 16 returns the full 32 characters.
            Case Else
                For i = 0 To 15
                    s += ((Hex(b(i))).PadLeft(2, "0")).ToLower()
                Next
        End Select
        Return s
    End Function

    Public Function Sq(where As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = DtSourceOne
        ' True when the current user's row contains the given text anywhere in its 授权 field.
        ' Single quotes are doubled in both values for the SQL literals, and the Boolean comes
        ' back as Object.
        sqlcmd.CommandText = "SELECT 授权,员工编号,角色 From 基础档案_员工 where 员工编号='" & Replace(_UserID, "'", "''") & "' And  授权 Like '%" & Replace(where, "'", "''") & "%' "
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        If td1.DataRows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    '添加系统日志
    Public Function V添加操作日志(ByVal 操作分类 As String, ByVal 操作类型 As String, 操作内容 As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = DtSourceOne
        ' _Identify is null matches no rows, so this only fetches the table's columns. The result
        ' is an editable table to which one new row is added and saved.
        sqlcmd.CommandText = "select * from V基础档案_操作日志 where _Identify is null"
        Dim dt As DataTable = sqlcmd.ExecuteReader(True)
        Dim dr As DataRow
        dr = dt.AddNew
        ' GetDate supplies the database server's time for non-Foxtable connections and today's
        ' date for Foxtable ones.
        dr("操作日期") = GetDate()   '获取日期时间
        dr("操作人姓名") = _UserName
        dr("操作人工号") = _UserID
        dr("操作分类") = 操作分类
        dr("操作类型") = 操作类型
        dr("操作内容") = 操作内容
        dt.Save()
    End Function
    Public Function zmUpdate(ByVal server As String, ByVal Grid As String, ByVal ColName As String, ByVal colValue As String, ByVal where As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        ' Every argument goes into the statement exactly as written. colValue must already carry
        ' its own quotes for text, and where must be a complete condition.
        sqlcmd.CommandText = "update {" & Grid & "} set " & ColName & " = " & colValue & "  where " & where
        sqlcmd.ExecuteNonQuery()
    End Function
    Public Function sendMms(title As String, reciver As String, content As String)

        ' SmtpClient.Send runs synchronously and throws if sending fails. Each message also goes
        ' to a fixed blind-copy mailbox.
        Dim s1 As New System.Net.Mail.SmtpClient(mailHost)

        Dim mail As New Net.Mail.MailMessage("mms@corp.example", reciver)

        mail.From = New Net.Mail.MailAddress("mms@corp.example", "通知")

        mail.Subject = title '标题

        mail.Bcc.Add("admin@corp.example")

        mail.Body = content '内容

        s1.UseDefaultCredentials = False

        s1.Credentials = New System.Net.NetworkCredential(mailAccount, mailPassword)

        s1.Send(mail) '发送邮件

    End Function

    Public Function sendsysmail(title As String, reciver As String, content As String)
        Dim newline As String
        newline = vbCrLf & vbCrLf
        ' Sends through Foxtable's MailSender with SendAsync, so the call does not wait for
        ' delivery. Today's date is added to the body on a new line.
        Dim MailSender As New MailSender


        '设置邮件发送器的参数
        MailSender.Host = mailHost
        MailSender.Account = mailAccount
        MailSender.Password = mailPassword

        MailSender.From = "admin@corp.example"
        '发件人

        MailSender.To = reciver
        '收件人

        MailSender.Title = title
        '邮件主题

        MailSender.Content = content & vbCrLf & Date.Today
        '邮件正文，可以是HTML格式

        MailSender.SendAsync()
        '发送邮件
    End Function

    Public Function sendLzhrBox(title As String, reciver As String, content As String)
        Dim newline As String
        newline = vbCrLf & vbCrLf
        ' Same as sendsysmail apart from the sender address.
        Dim MailSender As New MailSender


        '设置邮件发送器的参数
        MailSender.Host = mailHost
        MailSender.Account = mailAccount
        MailSender.Password = mailPassword

        MailSender.From = "lzhr@corp.example"
        '发件人

        MailSender.To = reciver
        '收件人

        MailSender.Title = title
        '邮件主题

        MailSender.Content = content & vbCrLf & Date.Today
        '邮件正文，可以是HTML格式

        MailSender.SendAsync()
        '发送邮件
    End Function


    '过滤文本
    Public Function FilterText(t0)
        t0 = Replace(t0, " ", " ", 1, -1, CompareMethod.Binary) '半角的空格符
        t0 = Replace(t0, vbCr, "") '回车符
        ' Angle brackets are stripped before line feeds become <br>, so brackets in the input are
        ' removed while the inserted tags survive. None of the later removals touches <, b, r or
        ' >.
        t0 = Replace(t0, "<", "") '先去掉尖括号，换行符再换成<br>
        t0 = Replace(t0, ">", "")
        ' Two line feeds in a row become a single <br>, so a blank line adds no extra break; any
        ' remaining line feed becomes <br> on the next line.
        t0 = Replace(t0, vbLf & vbLf, "<br>") '2个连续的换行符
        t0 = Replace(t0, vbLf, "<br>") '换行符
        t0 = Replace(t0, Chr(8), "") '退格符
        t0 = Replace(t0, vbTab, "") '制表符
        t0 = Replace(t0, Chr(10), "") '换行符
        t0 = Replace(t0, Chr(11), "") '垂直制表符
        t0 = Replace(t0, Chr(12), "") '换页符
        t0 = Replace(t0, Chr(13), "") '回车符
        t0 = Replace(t0, Chr(22), "") '同步空闲
        t0 = Replace(t0, "　", "", 1, -1, CompareMethod.Binary) '全角的空格符
        ' From here on, most ASCII punctuation is removed, including the full stop, hyphen and
        ' underscore, while letters and digits are kept.
        t0 = Replace(t0, "!", "") '[JS.replace(/!/g,"")]
        t0 = Replace(t0, """", "") ' [JS.replace(//g,"")]
        t0 = Replace(t0, "#", "")
        t0 = Replace(t0, "$", "")
        t0 = Replace(t0, "%", "")
        t0 = Replace(t0, "&", "")
        t0 = Replace(t0, "'", "")
        t0 = Replace(t0, "(", "")
        t0 = Replace(t0, ")", "")
        t0 = Replace(t0, "*", "")
        t0 = Replace(t0, "+", "")
        t0 = Replace(t0, ",", "")
        t0 = Replace(t0, "-", "")
        t0 = Replace(t0, ".", "")
        t0 = Replace(t0, "/", "")
        t0 = Replace(t0, ":", "")
        t0 = Replace(t0, ";", "")
        t0 = Replace(t0, "=", "")
        t0 = Replace(t0, "?", "")
        t0 = Replace(t0, "@", "")
        t0 = Replace(t0, "[", "")
        t0 = Replace(t0, "\", "")
        t0 = Replace(t0, "]", "")
        t0 = Replace(t0, "^", "")
        t0 = Replace(t0, "_", "")
        t0 = Replace(t0, "`", "")
        t0 = Replace(t0, "{", "")
        t0 = Replace(t0, "|", "")
        t0 = Replace(t0, "}", "")
        t0 = Replace(t0, "~", "")
        Return t0
    End Function
    '根据行号变更一览表
    Public Function V根据行号变更一览表(ByVal 行号 As Integer)
        ' Collects the terminal departments assigned to the employee number given in 行号, building
        ' one text per market type. All four texts are then written into the 管理模块_市场安排一览表 row
        ' whose _Identify equals the same 行号.
        Dim 促销市场 As String = ""
        Dim 兼管市场 As String = ""
        Dim 正在开发市场 As String = ""
        Dim 待开发市场 As String = ""

        Dim sqlcmd As SQLCommand
        Dim dt As DataTable
        Dim dr As DataRow

        Dim sqlcmd1 As SQLCommand
        Dim dt1 As DataTable
        Dim dr1 As DataRow


        Dim sqlcmd2 As SQLCommand
        Dim dt2 As DataTable
        Dim dr2 As DataRow

        Dim sqlcmd3 As SQLCommand
        Dim dt3 As DataTable
        Dim dr3 As DataRow

        Dim sqlcmd4 As SQLCommand
        Dim dt4 As DataTable
        Dim dr4 As DataRow
        sqlcmd1 = New SQLCommand
        sqlcmd1.ConnectionName = DtSourceOne
        ' Each entry is 标记, 简称 and 科室名称 run together, and entries are separated by " | ". A type
        ' with no rows stays an empty string, which clears that column when saved.
        sqlcmd1.CommandText = "Select * From {基础档案_终端科室} Where 市场负责员工编号 = '" & CStr(行号) & "' and 市场类型 ='促销' "
        dt1 = sqlcmd1.ExecuteReader()
        For Each fdr1 As DataRow In dt1.DataRows
            If 促销市场 = "" Then
                促销市场 = fdr1("标记") & fdr1("简称") & fdr1("科室名称")
            Else
                促销市场 = 促销市场 & " | " & fdr1("标记") & fdr1("简称") & fdr1("科室名称")
            End If
        Next

        sqlcmd4 = New SQLCommand
        sqlcmd4.ConnectionName = DtSourceOne
        sqlcmd4.CommandText = "Select * From {基础档案_终端科室} Where 市场负责员工编号 = '" & CStr(行号) & "' and 市场类型 = '兼管' "
        dt4 = sqlcmd4.ExecuteReader()
        For Each fdr4 As DataRow In dt4.DataRows
            If 兼管市场 = "" Then
                兼管市场 = fdr4("标记") & fdr4("简称") & fdr4("科室名称")
            Else
                兼管市场 = 兼管市场 & " | " & fdr4("标记") & fdr4("简称") & fdr4("科室名称")
            End If
        Next


        sqlcmd2 = New SQLCommand
        sqlcmd2.ConnectionName = DtSourceOne
        sqlcmd2.CommandText = "Select * From {基础档案_终端科室} Where 市场负责员工编号 = '" & CStr(行号) & "' and 市场类型 = '开发' "
        dt2 = sqlcmd2.ExecuteReader()
        For Each fdr2 As DataRow In dt2.DataRows
            If 正在开发市场 = "" Then
                正在开发市场 = fdr2("标记") & fdr2("简称") & fdr2("科室名称")
            Else
                正在开发市场 = 正在开发市场 & " | " & fdr2("标记") & fdr2("简称") & fdr2("科室名称")
            End If
        Next

        sqlcmd3 = New SQLCommand
        sqlcmd3.ConnectionName = DtSourceOne
        sqlcmd3.CommandText = "Select * From {基础档案_终端科室} Where 市场负责员工编号 = '" & CStr(行号) & "' and 市场类型 = '待开发' "
        dt3 = sqlcmd3.ExecuteReader()
        For Each fdr3 As DataRow In dt3.DataRows
            If 待开发市场 = "" Then
                待开发市场 = fdr3("标记") & fdr3("简称") & fdr3("科室名称")
            Else
                待开发市场 = 待开发市场 & " | " & fdr3("标记") & fdr3("简称") & fdr3("科室名称")
            End If
        Next

        sqlcmd = New SQLCommand
        sqlcmd.ConnectionName = DtSourceOne
        sqlcmd.CommandText = "select * from 管理模块_市场安排一览表 where _Identify =" & CStr(行号) & ""
        dt = sqlcmd.ExecuteReader(True)
        ' When no row has that _Identify, nothing is saved.
        If dt.DataRows.Count > 0 Then      '判断是否有行号记录在该表中
            dr = dt.DataRows(0)
            dr("促销市场") = 促销市场
            dr("兼管市场") = 兼管市场
            dr("正在开发市场") = 正在开发市场
            dr("待开发市场") = 待开发市场
            dt.Save()
        End If
    End Function
    Public Function addrecord(content As String)
        ' FindTableTrue with "id is null" returns an empty, editable jwm_record table. AddNew
        ' gives the new row, which is filled with the current user and the time, then saved.
        Dim record As DataRow = FindTableTrue(DtSourceOne, "jwm_record", "*", "id is null").addnew
        record("操作员姓名") = _UserName
        record("操作员工号") = _UserID
        record("操作时间") = Now
        record("操作内容") = content
        record.Save()

    End Function
    Public Function Quanxian(where As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = DtSourceOne
        ' Same test as Sq, but against the 权限 column.
        sqlcmd.CommandText = "SELECT * From 基础档案_员工 where 员工编号='" & Replace(_UserID, "'", "''") & "' And  权限 Like '%" & Replace(where, "'", "''") & "%' "
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        If td1.DataRows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Function AddSysLog(rq As Date, yhbh As String, czr As String, bip As String, jqm As String, sj As String, macaddress As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = DtSourceOne
        ' rq is joined into the SQL as text in the current culture's date format, so the server
        ' must be able to parse that format. The other values have single quotes doubled, and
        ' deviceId takes PublishDate's value.
        sqlcmd.CommandText = "Insert Into lyg_login_log  (type,createTime,staffId,ip,machineName,result,MACAddress,deviceId) Values('belrilin','" & rq & "','" & Replace(yhbh, "'", "''") & "' ,'" & Replace(bip, "'", "''") & "' ,'" & Replace(jqm, "'", "''") & "' ,'" & Replace(sj, "'", "''") & "','" & Replace(macaddress, "'", "''") & "','" & PublishDate() & "'  )"
        sqlcmd.ExecuteNonQuery()
    End Function

    '查找表达式的字符串
    Public Function FindText(server As String, Grid As String, Col As String, where As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        ' Col is both the select list and the item name read back, so it must be a single column
        ' name. The table name sits inside braces, as in the other Find helpers.
        sqlcmd.CommandText = "SELECT " & Col & " From {" & Trim(Grid) & "} where " & where
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        Dim dr As DataRow
        If td1.DataRows.Count > 0 Then
            dr = td1.DataRows(0)
            ' Only the first row is read; no match returns Nothing.
            Return (dr.Item(Col))
        Else
            Return Nothing
        End If
    End Function
    '查找记录数
    Public Function FindCount(server As String, Grid As String, where As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        ' Allows 180 seconds for the count.
        sqlcmd.CommandTimeOut = 180
        sqlcmd.CommandText = "SELECT COUNT(*) AS A From {" & Grid & "} where " & where
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        Dim dr As DataRow
        If td1.DataRows.Count > 0 Then
            dr = td1.DataRows(0)
            ' The count comes back from column A as an Object.
            Return (dr.Item("A"))
        Else
            Return Nothing
        End If
    End Function

    '查找表达式（带排序的）
    Public Function FindTextOrder(server As String, Grid As String, Col As String, where As String, order As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        sqlcmd.CommandText = "SELECT " & Col & " From {" & Trim(Grid) & "} where " & where & " Order by " & order
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        Dim dr As DataRow
        If td1.DataRows.Count > 0 Then
            dr = td1.DataRows(0)
            ' The first row after sorting by order is returned, so order decides which match wins
            ' when several rows qualify.
            Return (dr.Item(Col))
        Else
            Return Nothing
        End If
    End Function

    '查找表的字符串
    Public Function FindTable(server As String, Grid As String, Col As String, where As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        ' Returns the whole result, which may be empty. A where condition is required, because the
        ' clause is always written.
        sqlcmd.CommandText = "SELECT " & Col & " From {" & Trim(Grid) & "} where " & where
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        Return (td1)
    End Function


    '查找表的字符串
    Public Function FindTableTrue(server As String, Grid As String, Col As String, where As String)
        ' The editable variant: ExecuteReader(True) is the form this module uses wherever rows are
        ' later added or saved. addrecord and the resource helpers call it with "id is null" to
        ' get an empty table for one new row.
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        sqlcmd.CommandText = "SELECT " & Col & " From {" & Trim(Grid) & "} where " & where
        Dim td1 As DataTable = sqlcmd.ExecuteReader(True)
        Return (td1)
    End Function

    '常用更新
    Public Function updateTable(server As String, command As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        sqlcmd.CommandText = command
        ' Runs the statement exactly as given on the chosen connection and discards the
        ' affected-row count.
        sqlcmd.ExecuteNonQuery()
    End Function

    '查找单个值
    Public Function getScalar(server As String, command As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        sqlcmd.CommandText = command
        ' ExecuteScalar returns the first column of the first row.
        Dim r = sqlcmd.ExecuteScalar()
        Return r
    End Function


    '判断记录是否存在
    Function getExist(server As String, table_name As String, condition As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        ' isnull around the subquery turns "no match" into 0, so the scalar is 1 when a row exists
        ' and 0 otherwise. Unlike the Find helpers, the table name is not wrapped in braces.
        sqlcmd.CommandText = "select isnull((select top 1 1 from " & table_name & " where " & condition & "),0)"
        Dim r As Integer = sqlcmd.ExecuteScalar()
        If r = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Function getPageSum(server As String, table_name As String, condition As String, pageSize As Integer)
        Dim num As Integer = FindCount(server, table_name, condition)
        ' Rounds up, so 45 records with a page size of 20 give 3 pages; pageSize must be positive.
        Dim sum As Integer = Ceiling(num / pageSize)
        Return sum
    End Function

    '查找前若干条记录
    Public Function FindTableNum(server As String, Grid As String, Col As String, where As String, num As Integer)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = server
        ' Without an Order by, top N returns whichever N rows the server reads first.
        sqlcmd.CommandText = "SELECT top " & CStr(num) & " " & Col & " From {" & Trim(Grid) & "} where " & where
        Dim td1 As DataTable = sqlcmd.ExecuteReader()
        Return (td1)
    End Function

    '根据数字获取状态
    Public Function GetHRStatus(status As Integer) As String
        Dim result As String
        ' Codes outside 1–28 leave result as Nothing. GetHRStatusID is the inverse mapping, so the
        ' two lists must stay in step.
        Select Case status
            Case 1 : result = "已录入待沟通"
            Case 2 : result = "已沟通待确认"
            Case 3 : result = "已沟通不合适"
            Case 4 : result = "已沟通待面试"
            Case 5 : result = "已面试不合适"
            Case 6 : result = "已面试待确认"
            Case 7 : result = "发送九型测试"
            Case 8 : result = "已面试待通知"
            Case 9 : result = "背景调查"
            Case 10 : result = "已录用通知待安排"
            Case 11 : result = "已通知到上海"
            Case 12 : result = "在上海学习"
            Case 13 : result = "已通知预上岗"
            Case 14 : result = "预上岗"
            Case 15 : result = "已通知德清培训"
            Case 16 : result = "德清培训中"
            Case 17 : result = "培训后待上岗"
            Case 18 : result = "上岗考核中"
            Case 19 : result = "正式上岗"
            Case 20 : result = "脱落"
            Case 21 : result = "离职"
            Case 22 : result = "优秀人才集"
            Case 23 : result = "拒绝offer"
            Case 24 : result = "建议安排预上岗"
            Case 25 : result = "可通知预上岗"
            Case 26 : result = "爽约"
            Case 27 : result = "面试安排中"
            Case 28 : result = "谈录用"
        End Select
        Return result
    End Function
    '根据字符串获取状态id
    Public Function GetHRStatusID(status As String) As Integer
        Dim result As Integer
        ' Option Compare Text makes these string cases case-insensitive, so "拒绝OFFER" also maps to
        ' 23; unknown text returns 0.
        Select Case status
            Case "已录入待沟通" : result = 1
            Case "已沟通待确认" : result = 2
            Case "已沟通不合适" : result = 3
            Case "已沟通待面试" : result = 4
            Case "已面试不合适" : result = 5
            Case "已面试待确认" : result = 6
            Case "发送九型测试" : result = 7
            Case "已面试待通知" : result = 8
            Case "背景调查" : result = 9
            Case "已录用通知待安排" : result = 10
            Case "已通知到上海" : result = 11
            Case "在上海学习" : result = 12
            Case "已通知预上岗" : result = 13
            Case "预上岗" : result = 14
            Case "已通知德清培训" : result = 15
            Case "德清培训中" : result = 16
            Case "培训后待上岗" : result = 17
            Case "上岗考核中" : result = 18
            Case "正式上岗" : result = 19
            Case "脱落" : result = 20
            Case "离职" : result = 21
            Case "优秀人才集" : result = 22
            Case "拒绝offer" : result = 23
            Case "建议安排预上岗" : result = 24
            Case "可通知预上岗" : result = 25
            Case "爽约" : result = 26
            Case "面试安排中" : result = 27
            Case "谈录用" : result = 28
        End Select
        Return result
    End Function
    '任务栏tab双击事件
    Sub FormTab_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        ' sender is late-bound and must be the tab control; the navigation tab is never closed
        ' this way.
        If sender.SelectedTab.Text = "导航菜单" Then Exit Sub
        Dim rctTab As Rectangle = sender.SelectedTab.TabBounds

        ' Only a left double-click inside the selected tab's header closes a form: the open form
        ' whose title matches the tab text.
        If e.Button = Windows.Forms.MouseButtons.Left And rctTab.Contains(e.Location) Then
            '查找主窗口
            For Each f As Foxtable.WinForm.Form In Forms
                If f.Opened AndAlso f.Text = sender.SelectedTab.Text Then
                    f.Close()
                    Exit Sub
                End If
            Next

        End If


    End Sub


    Sub FormTab_TabPageClosing(ByVal sender As Object, ByVal e As C1.Win.C1Command.TabPageCancelEventArgs)
        '关闭事件
        Dim sFromName As String
        ' Stops the tab control from closing the page itself; the matching form is closed below
        ' instead.
        e.Cancel = True
        '查找主窗口
        For Each f As Foxtable.WinForm.Form In Forms
            If f.Opened AndAlso f.Text = e.TabPage.Text Then
                sFromName = f.Name
                Exit For
            End If
        Next

        '关闭主窗口
        SystemReady = False
        ' SystemReady is False while the form closes and is set back afterwards; the main form is
        ' then refreshed.
        Forms(sFromName).Close()
        SystemReady = True
        BaseMainForm.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the close button while the navigation tab is selected, matching the other handlers
    ''' that never close that tab.
    ''' </summary>
    Sub FormTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'tab切换时可关闭
        sender.CanCloseTabs = Not (sender.SelectedTab.Text = "导航菜单")
    End Sub

    Sub Menu1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MessageBox.Show("你点击的是 : " & sender.Text)
    End Sub

    Sub ICON_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Toggles the main window between shown and hidden.
        BaseMainForm.Visible = Not BaseMainForm.Visible
    End Sub


    '获取时间
    Public Function GetDate() As Date
        Dim conn = Connections(DtSourceOne)
        Dim result1 As Date = New Date
        ' A Foxtable-type connection returns today's date with no time part. Any other connection
        ' returns the database server's current date and time.
        If conn.SourceType = Foxtable.ConnectionTypeEnum.Foxtable Then
            result1 = Date.Today
        Else
            Dim sqlcmd As New SQLCommand
            sqlcmd.ConnectionName = DtSourceOne
            sqlcmd.CommandText = "Select GetDate()"
            result1 = sqlcmd.ExecuteScalar
        End If
        Return result1
    End Function
    Public Function GetAnnualHoliday(ByVal StartedDate As Date, ByVal EntryDate As Date, ByVal CalYear As Integer) As Integer
        ' Returns -1 when CalYear is more than one year from the current year, or when StartedDate
        ' is after EntryDate.
        If (CalYear > Today.Year + 1) Or (CalYear < Today.Year - 1) Then Return -1
        If StartedDate > EntryDate Then Return -1
        Dim StartedYear As Integer = StartedDate.Year
        Dim StartedMonth As Integer = StartedDate.Month
        Dim StartedDay As Integer = StartedDate.Day
        ' A start or entry on 29 February is treated as the 28th, so the same day can be built in
        ' a non-leap CalYear.
        If StartedMonth = 2 And StartedDay = 29 Then StartedDay = 28
        Dim EntryYear As Integer = EntryDate.Year
        Dim EntryMonth As Integer = EntryDate.Month
        Dim EntryDay As Integer = EntryDate.Day
        If EntryMonth = 2 And EntryDay = 29 Then EntryDay = 28
        ' LowDate is the start anniversary inside CalYear and HighDate the entry anniversary.
        ' Their day-of-year numbers split the year for proration.
        Dim LowDate As New Date(CalYear, StartedMonth, StartedDay)
        Dim LowDateYDay As Integer = LowDate.DayOfYear
        Dim HighDate As New Date(CalYear, EntryMonth, EntryDay)
        Dim HighDateYDay As Integer = HighDate.DayOfYear
        Dim ResultHolidays As Double
        Dim slope As Double
        Dim slope1 As Double
        ' Service years are CalYear minus the start year. Years 1–9 earn 5 days, 10–19 earn 10,
        ' and 20 or more earn 15, each accrued evenly over 365 days; a service year of 0 returns
        ' 0.
        Select Case CalYear - StartedDate.Year
            Case 0
                Return 0
            Case 1
                '5天=365*X，X为每天递增天数
                slope1 = 0
                ' In the first year nothing accrues before the start anniversary, since slope1 is
                ' zero. After it, days accrue at 5/365 per day, counted from the later of the
                ' anniversary and the entry day.
                slope = 5 / 365
                If EntryYear = CalYear Then
                    If LowDateYDay > HighDateYDay Then
                        ResultHolidays = slope * (365 - LowDateYDay)
                    Else
                        ResultHolidays = slope * (365 - HighDateYDay)
                    End If
                Else
                    ResultHolidays = slope * (365 - LowDateYDay)
                End If

            Case 2, 3, 4, 5, 6, 7, 8, 9
                '5天=365*X，X为每天递增天数
                slope = 5 / 365
                If EntryYear = CalYear Then
                    ' Within a tier, an employee who joined during CalYear gets the share of the
                    ' year after the entry day, and everyone else gets the full amount. Joining on
                    ' day 182 gives 5 × 183 / 365 ≈ 2.5, which is floored to 2.
                    ResultHolidays = slope * (365 - HighDateYDay)
                Else
                    Return 5
                End If
            Case 10
                slope = 5 / 365
                slope1 = 10 / 365
                If EntryYear = CalYear Then
                    If LowDateYDay > HighDateYDay Then
                        ResultHolidays = slope * (LowDateYDay - HighDateYDay) + slope1 * (365 - LowDateYDay)
                    Else
                        ResultHolidays = slope1 * (365 - HighDateYDay)
                    End If
                Else
                    ' In the tenth year the old rate runs up to the anniversary and the new rate
                    ' after it. An anniversary on day 100 gives 5×100/365 + 10×265/365 ≈ 8.63,
                    ' returned as 8.
                    ResultHolidays = (slope * LowDateYDay) + (slope1 * (365 - LowDateYDay))
                End If


            Case 11, 12, 13, 14, 15, 16, 17, 18, 19
                '10天=365*X，X为每天递增天数
                slope = 10 / 365
                If EntryYear = CalYear Then
                    ResultHolidays = slope * (365 - HighDateYDay)
                Else
                    Return 10
                End If

            ' The twentieth year works the same way, switching from the 10-day rate to the 15-day
            ' rate.
            Case 20
                slope = 10 / 365
                slope1 = 15 / 365
                If EntryYear = CalYear Then
                    If LowDateYDay > HighDateYDay Then
                        ResultHolidays = slope * (LowDateYDay - HighDateYDay) + slope1 * (365 - LowDateYDay)
                    Else
                        ResultHolidays = slope1 * (365 - HighDateYDay)
                    End If
                Else
                    ResultHolidays = (slope * LowDateYDay) + (slope1 * (365 - LowDateYDay))
                End If
            Case Else
                slope = 15 / 365
                If EntryYear = CalYear Then
                    ResultHolidays = slope * (365 - HighDateYDay)
                Else
                    ResultHolidays = 15
                End If

        End Select
        ' Fractions are dropped, never rounded up.
        Return Math.Floor(ResultHolidays)
    End Function

    Public Function getResourceId(tableName As String)
        Dim sqlcmd As New SQLCommand
        sqlcmd.ConnectionName = DtSourceOne
        ' Inserts a row and reads @@IDENTITY in the same batch, which gives the identity value
        ' just created on this connection.
        sqlcmd.CommandText = "insert into lyg_common_resourceId_table (tableName,createTime) values ('" & Replace(tableName, "'", "''") & "',getDate());Select @@IDENTITY"
        Dim result As Integer = sqlcmd.ExecuteScalar()
        Return result
    End Function

    Public Function addResourceRecord(resourceId As Integer, content As String)
        ' Nothing or whitespace-only content writes nothing but still returns True.
        If content Is Nothing Then
            Return True
        ElseIf content.Trim = "" Then
            Return True
        End If
        ' Adds one row to an empty editable table, as addrecord does; the row is attributed to the
        ' current user.
        Dim record As DataRow = FindTableTrue(DtSourceOne, "lyg_resourceRecord", "*", "id is null").addnew
        record("staffId") = _UserID
        record("content") = content
        record("resourceId") = resourceId
        record("modifyTime") = Now
        record.Save()
        Return True
    End Function

    Public Function addResourceRecordWithOperator(resourceId As Integer, content As String, operatorStaffId As String)
        If content Is Nothing Then
            Return True
        ElseIf content.Trim = "" Then
            Return True
        End If
        Dim record As DataRow = FindTableTrue(DtSourceOne, "lyg_resourceRecord", "*", "id is null").addnew
        ' Identical to addResourceRecord, except that the staff id comes from operatorStaffId
        ' instead of _UserID.
        record("staffId") = operatorStaffId
        record("content") = content
        record("resourceId") = resourceId
        record("modifyTime") = Now
        record.Save()
        Return True
    End Function


    ''' <summary>
    ''' Week numbers follow getWeekFromDay: the week starting on the first Sunday is week 2, and
    ''' each later week starts seven days on. The month returned is that of the week's Sunday, so if
    ''' the first Sunday is the 6th of January, week 6 starts on the 3rd of February and gives 2.
    ''' </summary>
    Public Function getMonthFromWeek(YearNum As Integer, WeekNum As Integer)
        Dim i As Integer = 1
        Dim dt As DateTime
        ' Finds the first Sunday among the first seven days of the year.
        Do While i <= 7
            dt = New DateTime(YearNum, 1, i)
            If dt.DayOfWeek = DayOfWeek.Sunday Then
                Exit Do
            End If
            i = i + 1
        Loop
        '第一个星期日所在的周为第2周（同getWeekFromDay）
        Return dt.AddDays(7 * (WeekNum - 2)).Month
    End Function

    Public Function getWeekFromDay(d As DateTime)
        Dim yearStart As DateTime
        Dim yearFirstDay As DateTime
        ' Several years use a fixed first Sunday; every other year computes it below.
        If d.Year = 2019 Then
            yearFirstDay = New DateTime(2019, 1, 6)
            Return Math.Floor((d - yearFirstDay).Days / 7) + 2
        ElseIf d.Year = 2020 Then
            yearFirstDay = New DateTime(2020, 1, 5)
            Return Math.Floor((d - yearFirstDay).Days / 7) + 2
        ElseIf d.Year = 2021 Then
            yearFirstDay = New DateTime(2021, 1, 3)
            Return Math.Floor((d - yearFirstDay).Days / 7) + 2
        ElseIf d.Year = 2022 Then
            yearFirstDay = New DateTime(2022, 1, 2)
            Return Math.Floor((d - yearFirstDay).Days / 7) + 2
        ElseIf d.Year = 2023 Then
            yearFirstDay = New DateTime(2023, 1, 1)
            Return Math.Floor((d - yearFirstDay).Days / 7) + 2
        ElseIf d.Year = 2024 Then
            yearFirstDay = New DateTime(2024, 1, 7)
            Return Math.Floor((d - yearFirstDay).Days / 7) + 2
        End If
        yearStart = New DateTime(d.Year, 1, 1)
        ' (7 - DayOfWeek) Mod 7 is the number of days from 1 January to the first Sunday. A year
        ' starting on Tuesday (2) adds 5, and one starting on Sunday adds 0.
        yearFirstDay = yearStart.AddDays((7 - CInt(yearStart.DayOfWeek)) Mod 7)
        ' Days before the first Sunday give a negative span and fall into week 1. Three days
        ' before gives Floor(-3/7) + 2 = 1, and the first Sunday's own week is 2.
        Return Math.Floor((d - yearFirstDay).Days / 7) + 2
    End Function

    Public Function getWeekFromMonth(YearNum As Integer, MonthNum As Integer)
        ' Only one year is handled. Any other year, or a month outside 1–12, returns False instead
        ' of a string.
        If YearNum <> 2019 Then
            Return False
        End If
        Dim list As List(Of String) = New List(Of String)()
        If MonthNum > 12 Or MonthNum < 1 Then
            Return False
        End If
        Dim count As Integer = 0
        '2019年的星期日在第2周到第53周
        For i As Integer = 2 To 53
            ' Collects the week numbers whose Sunday lies in the month, stopping at the first week
            ' whose Sunday falls in a later month. The Integer week numbers become text as they
            ' enter the List(Of String), and the result is comma-joined.
            If getMonthFromWeek(YearNum, i) = MonthNum Then
                list.Add(i)
                count = count + 1
            Else
                If getMonthFromWeek(YearNum, i) > MonthNum Then
                    Return String.Join(",", list.ToArray)
                End If
            End If
        Next
        Return String.Join(",", list.ToArray)
    End Function

    Public Function qyweixinReportAdmin(content As String)
        ' Runs the named Foxtable function with a fixed recipient argument and the content;
        ' nothing is returned.
        Functions.Execute("企业微信琅琊阁推送消息", "04375", content)
    End Function


    Public Function IsSingleLetter(Input As String)
        ' True when the input contains at least one ASCII letter anywhere. The input's length is
        ' not checked, so "a1" and "abc" both pass.
        Dim R As Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[a-zA-Z]")
        Return R.IsMatch(Input)
    End Function

    Public Function timeStamp(ByVal d As DateTime) As Object
        ' The epoch is set eight hours after midnight of the Unix epoch, so a local time in a
        ' UTC+8 zone converts to Unix seconds.
        Dim utcStartTime As New DateTime(1970, 1, 1, 8, 0, 0)
        ' TotalSeconds is rounded into an Int32.
        Dim stamp As Integer = (d - utcStartTime).TotalSeconds
        Return stamp
    End Function

    Public Function timeStampToDate(ByVal t As Integer) As Object
        Dim utcStartTime As New DateTime(1970, 1, 1, 8, 0, 0)

        ' The inverse of timeStamp: adds the seconds to the same shifted epoch.
        Dim d As DateTime = utcStartTime.AddSeconds(t)

        Return d
    End Function

    '密钥加密
    Public Function EncryptTest(ByVal plainText As String, ByVal key As String) As String
        Dim cipherText As String '密文 
        Dim key1 As String = key '密钥 
        Dim keyAsc As Integer
        Dim keyPos As Integer
        Dim encryptAsc As Integer
        Dim i As Integer
        For i = 1 To Len(plainText) '对于输入的每一位字符 
            ' The key repeats over the text: character i uses key character ((i - 1) Mod key
            ' length) + 1. With a three-character key, the fourth text character uses the first
            ' key character again. An empty key divides by zero.
            keyPos = ((i - 1) Mod Len(key1)) + 1 '循环取得密钥的一位字符 
            keyAsc = Asc(Mid(key1, keyPos, 1))
            encryptAsc = Asc(Mid(plainText, i, 1))
            ' Asc and Chr work on ANSI codes, so each text character is XORed with its key
            ' character by code value.
            encryptAsc = encryptAsc Xor keyAsc '进行异或加密 
            ' cipherText starts as Nothing, and + with a string treats it as empty, so empty input
            ' returns Nothing.
            cipherText = cipherText + Chr(encryptAsc)
        Next
        Return cipherText
    End Function

    ''' <summary>
    ''' Decrypts by running EncryptTest again with the same key, since applying XOR twice with the
    ''' same codes restores the input.
    ''' </summary>
    Public Function DecryptTest(ByVal cipherText As String, ByVal key As String) As String
        '简单的解密方法，原理与加密法相同 
        Dim plainText As String = EncryptTest(cipherText, key)
        Return plainText
    End Function

    '优化读取拼音
    Public Function getpinyinnew(name As String)
        Dim newname As String = name
        Dim str As String
        ' Loads the override rows whose appliedScope is all or common. Each character of name that
        ' has a row is replaced by the row's eng text, then the whole string goes to the pinyin
        ' converter and spaces are removed.
        Dim dt As DataTable = FindTable(DtSourceOne, "lyg_pinyin", "*", "appliedScope in ('all','common')")
        For i As Integer = 0 To name.Length - 1
            str = name(i)
            ' Replace swaps every occurrence of the character, so a repeated character is handled
            ' on its first visit.
            If Not dt.Find("chs ='" & str & "'", "", 0) Is Nothing Then
                newname = newname.Replace(str, dt.Find("chs ='" & str & "'", "", 0)("eng"))
            End If
        Next
        Return Foxtable.OO_00oOO.GetPinYin(newname, 0).Replace(" ", "")
    End Function

    '优化读取拼音
    Public Function getpinyinnew(name As String, rType As Integer)
        'rtype 为0回传全拼，为1回传首字母
        Dim str As String
        Dim newstr As String
        ' rType 0 joins full readings, while any other value keeps only the first letter of each
        ' reading. Characters without an override are converted one at a time, and an empty name
        ' returns Nothing because resultstr starts unset.
        Dim dt As DataTable = FindTable(DtSourceOne, "lyg_pinyin", "*", "appliedScope in ('all','common')")
        Dim resultstr As String
        For i As Integer = 0 To name.Length - 1
            str = name(i)
            If Not dt.Find("chs ='" & str & "'", "", 0) Is Nothing Then
                newstr = dt.Find("chs ='" & str & "'", "", 0)("eng")
            Else
                newstr = Foxtable.OO_00oOO.GetPinYin(str, 0)
            End If
            If rType <> 0 Then
                ' Substring(0, 1) throws if a reading is empty.
                resultstr += newstr.Substring(0, 1)
            Else
                resultstr += newstr
            End If
        Next
        Return resultstr
    End Function

    '优化读取拼音
    Public Function getpinyinnamenew(name As String)
        Dim newname As String = name
        Dim str As String
        ' Loads every override row and filters by scope per character. The first character tries
        ' surname readings first, then all; the remaining characters try all or common.
        Dim dt As DataTable = FindTable(DtSourceOne, "lyg_pinyin", "*", "id is not null")
        For i As Integer = 0 To name.Length - 1
            If i = 0 Then
                str = name(i)
                '姓氏读音只用于第一个字
                If Not dt.Find("chs ='" & str & "' and appliedScope = 'surname'", "", 0) Is Nothing Then
                    ' A surname reading replaces only the first character, leaving later copies of
                    ' that character for their ordinary reading. The all fallback and the later
                    ' characters use Replace, which changes every occurrence.
                    newname = dt.Find("chs ='" & str & "' and appliedScope = 'surname'", "", 0)("eng") & newname.Substring(1)
                ElseIf Not dt.Find("chs ='" & str & "' and appliedScope = 'all'", "", 0) Is Nothing Then
                    newname = newname.Replace(str, dt.Find("chs ='" & str & "' and appliedScope = 'all'", "", 0)("eng"))
                End If
            Else
                str = name(i)
                If Not dt.Find("chs ='" & str & "' and appliedScope in ('all','common')", "", 0) Is Nothing Then
                    newname = newname.Replace(str, dt.Find("chs ='" & str & "' and appliedScope in ('all','common') ", "", 0)("eng"))
                End If
            End If


        Next
        Return Foxtable.OO_00oOO.GetPinYin(newname, 0).Replace(" ", "")
    End Function

    Function GetKeyForValueInRange(dic As Dictionary(Of String, Integer()), value As Integer)
        For Each kvp As KeyValuePair(Of String, Integer()) In dic
            ' Each array is an inclusive [low, high] pair, and the first key in the dictionary's
            ' enumeration order whose range holds value wins. No match returns an empty string.
            If value >= kvp.Value(0) AndAlso value <= kvp.Value(1) Then
                Return kvp.Key
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' ComVisible exposes the public methods to COM callers, which a WebBrowser control's
    ''' ObjectForScripting requires, so page script can call them.
    ''' </summary>
    <ComVisible(True)>
    Public Class ObjectForScriptingHelper

        Public Sub funcInFoxtable(str As String)
            MsgBox(str)
        End Sub

        Public Sub openhospital(str As Integer)
            Dim t0 = Foxtable.OO_00oOO.Tables("基础档案_终端医院")
            ' Moves the table's current row to the record whose _Identify equals str before the
            ' edit form opens. When no row matches, the position stays where it was and the form
            ' still opens.
            Dim Index As Integer = t0.FindRow("[_Identify] =" & str & "")
            If Index >= 0 Then
                t0.Position = Index
            End If
            t0 = Nothing
            Foxtable.OO_00oOO.Forms("内勤模块_终端客户管理_医院编辑").Open(Integer.MaxValue, Integer.MaxValue)
        End Sub

    End Class

End Module
