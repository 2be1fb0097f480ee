''' <summary>
''' Keeps program-wide settings and state as public module fields, so any code in the project reads
''' and writes the same values directly. Nothing here runs except the field initializers, which are
''' evaluated once before the module is first used.
''' </summary>
Module PublicVal
    '背景图片
    Public BgImg As System.Drawing.Image
    '主页背景
    Public MainBg As System.Drawing.Image
    Public Mouse_Hover_Msg As String
    Public MasX As Integer = -100
    Public SoftIsBuy As Boolean = False '软件是否购买
    ''' <summary>
    ''' Suffixes are separated by "|" with no leading or trailing separator, so splitting on "|"
    ''' gives exactly one entry per suffix.
    ''' </summary>
    Public AllSuf As String = "com|net|org|edu|gov|int|mil|at|ad|ae|af|ai|al|am|ao|aq|ar|as|au|az|ba|bb|bd|be|bf|bg|bh|bi|bj|bm|bn|bo|br|bs|bt|bw|bz|ca|cf|cg|ch|ci|ck|cl|cm|cn|co|cr|cs|cu|cv|cy|cz|de|dj|dk|dm|do|dz|ec|ee|eg|eh|er|es|et|fi|fj|fk|fm|fr|ga|gb|gd|ge|gf|gh|gi|gl|gm|gn|gp|gq|gr|gt|gu|gw|gy|hk|hn|hr|ht|hu|id|ie|il|in|iq|ir|is|it|jm|jo|jp|ke|kh|km|kp|kr|kw|ky|kz|la|lb|lc|li|lk|lr|ls|lt|lu|lv|ly|ma|mc|md|me|mg|mh|ml|mn|mo|mp|mq|mr|ms|mt|mu|mv|mw|mx|my|mz|na|nc|ne|ng|ni|nl|no|np|nr|nu|nz|om|pa|pe|pf|pg|ph|pk|pl|pr|pt|py|qa|re|ro|rs|ru|rw|sa|sb|sc|sd|se|sg|sh|si|sj|sk|sl|sm|sn|so|sr|st|su|sv|sy|sz|td|tg|th|tj|tk|tm|tn|to|tp|tr|tt|tw|tz|ua|ug|uk|us|uy|uz|va|ve|vg|vi|vn|wf|ws|ye|yu|za|zm|zr|zw" '所有后缀
    ''' <summary>
    ''' This uses the same "|" format as AllSuf but with a trailing separator, so Split("com|", "|")
    ''' yields "com" followed by an empty entry.
    ''' </summary>
    Public SeleSuf As String = "com|" '选择的后缀
    Public NowSel As String = ""
    Public MinLen As Integer = 3
    Public MaxLen As Integer = 10
    Public FormOpa As Double = 0.95
    Private MyFont As New Font("", 9)
    Public OnlyShow As Boolean = False
    Public DoReList As New ArrayList
    Public UnReList As New ArrayList
    Public EdReList As New ArrayList
    Public Old_M_H_M As String = "Other" '以前选择的菜单
    Public SoftName As String = "DomainPlugin" '软件名
    Public AllowRu As Boolean = False
    Public Runtimes As Integer = 1
    ''' <summary>
    ''' The path is built once from the executable's folder, so config.ini is looked for beside the
    ''' program rather than in the current directory.
    ''' </summary>
    Public ConfigPath As String = System.Windows.Forms.Application.StartupPath & "\config.ini"
    Public SysIsCn As Boolean = False
    Public PcCode As String = ""
    Public NowRunId As String = ""
    Public IsVipUser As Boolean = False '是不是VIP
    Public AllSpChar As String = "àáâãäåāăąǟȧⱥḁạ̈̋ǎɓƀḃçćĉċčƈ̣̄̀̆ḍďđɖɗḋḑ̂èéêëēĕėęěẹẽƒḟ̃ĝğġģɠǥǧǵĥħȟḫḥḩìíîïĩīĭįǐɨịıĵǰɉ́ķƙǩḳḱĺļľłḿṁñńņňɲǹṇṅòóôõöōŏőơǫọƥṗṕŕŗřɽśŝşšșṡṣṭţťŧƭʈțṫẗùúûüũūŭůűųưʉụ̇ŵẁẃẅẋýŷÿƴỳỹȳźżžƶǯẑ̧'œæßþĳаӓӑӕбвгѓғҕһдђеӗёєжҗӝӂзӟӡѕиӣӥйіїјкӄҝҡҟқԛлљӆмнњңӊҥԋӈоӧөӫҩпҧрсҫтћԏҭќуӱӯўӳүұԝфхҳцҵџчҷӌӵҹҽҿшщыӹэәӛюяґѣѫѳѵ"
End Module
