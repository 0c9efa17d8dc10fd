<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public Class MainWindow
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",0)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Window As Talbelia.AccuGold.UI.MainWindow
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",14)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LayoutRoot As System.Windows.Controls.DockPanel
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",22)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents DeviceState As System.Windows.VisualStateGroup
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",23)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Ready As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",24)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents [Error] As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",25)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Offline As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",26)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Measuring As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",27)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ZeroStabilize As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",30)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents MSCalibrationVisiblity As System.Windows.VisualStateGroup
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",31)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Visible As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",32)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents NotVisible As System.Windows.VisualState
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",34)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents FooterBorder As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",35)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextState As System.Windows.Controls.TextBlock
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",46)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextStabilizationCountDown As System.Windows.Controls.TextBlock
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",54)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonConnect As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",55)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonDisconnect As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",63)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ComboBoxMSCalibration As System.Windows.Controls.ComboBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",73)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents HeaderBorder As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",75)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents HeaderGrid As System.Windows.Controls.Grid
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",87)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Menu As System.Windows.Controls.Menu
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",88)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents MainMenu_A As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",89)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents NewSession As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",90)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents OpenSession As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",92)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ImportSession As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",94)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents SaveSession As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",95)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents SaveSessionAs As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",97)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents CopyToClipboard As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",98)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ExportToExcel As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",100)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ImportLicenses As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",101)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LicenseInformation As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",103)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents SimpleMode As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",104)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ExpertMode As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",106)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ShowMatrix As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",107)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents UnitSettings As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",109)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Information As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",111)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents CloseApplication As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",112)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ShutdownSystem As System.Windows.Controls.MenuItem
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",115)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonQuickSave As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",116)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonQuickLoad As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",117)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonQuickNew As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",119)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonInformation As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",121)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonMinimize As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",122)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonMaximize As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",123)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonMaximizeIcon As System.Windows.Controls.Image
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",124)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonClose As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",135)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ContentArea As System.Windows.Controls.Grid
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",137)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ContentDock As System.Windows.Controls.DockPanel
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",147)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents GridQuickList As System.Windows.Controls.Grid
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",150)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonListUp As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",151)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonListDelete As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",152)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonListDown As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",153)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents NavMeasurements As System.Windows.Controls.ListBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",155)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelMeasurement As System.Windows.Controls.DockPanel
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",166)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents GridTabsAndProfiles As System.Windows.Controls.DockPanel
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",16)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectOverlay1 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",18)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine3 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",19)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine4 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",21)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectOverlay2 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",22)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine9 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",23)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine10 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",25)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TabButtonMeasure As System.Windows.Controls.RadioButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",26)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine5 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",27)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine6 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",28)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TabButtonList As System.Windows.Controls.RadioButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",29)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine7 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",30)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine8 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",31)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TabButtonWave As System.Windows.Controls.RadioButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",33)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectOverlay As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",34)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine1 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",35)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RectBorderLine2 As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",38)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ListDisplayProfiles As System.Windows.Controls.ComboBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",52)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents GridError As System.Windows.Controls.Grid
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",61)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelContentAndComments As System.Windows.Controls.Grid
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",63)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ColumnTabContent As System.Windows.Controls.ColumnDefinition
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",64)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ColumnTabComments As System.Windows.Controls.ColumnDefinition
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",70)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents GridComments As System.Windows.Controls.Grid
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",78)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents CheckboxCarryOver As System.Windows.Controls.CheckBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",85)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TextBoxComment As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",99)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents ButtonCustomizeMatrixLayout As System.Windows.Controls.Button
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",100)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PopupMatrixLayout As System.Windows.Controls.Primitives.Popup
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",105)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TabContent As System.Windows.Controls.Frame
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",130)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents GridSplitterComments As System.Windows.Controls.GridSplitter
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",132)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelDeviceSettings As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",134)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelDeviceSettingsTransform As System.Windows.Media.TranslateTransform
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",138)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelTriggerSources As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",139)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelTriggerLevels As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",140)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelDynamicStopTrigger As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",141)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelWaveModes As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",142)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelPrePulse As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",143)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelEndOfMeasurementDelay As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",144)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PanelOfflineWarning As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",151)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Toast As System.Windows.Controls.Border
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",153)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents FooterShadow As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Views\MainWindow.xaml",154)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents HeaderShadow As System.Windows.Shapes.Rectangle
    
    #End ExternalSource
    
    Private _contentLoaded As Boolean
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/Accu-Gold;component/views/mainwindow.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\Views\MainWindow.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Friend Function _CreateDelegate(ByVal delegateType As System.Type, ByVal handler As String) As System.Delegate
        Return System.Delegate.CreateDelegate(delegateType, Me, handler)
    End Function
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.Window = CType(target,Talbelia.AccuGold.UI.MainWindow)
            AddHandler Me.Window.SizeChanged, New System.Windows.SizeChangedEventHandler(AddressOf Me.WindowSizeChanged)
            Return
        End If
        If (connectionId = 2) Then
            Me.LayoutRoot = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 3) Then
            Me.DeviceState = CType(target,System.Windows.VisualStateGroup)
            Return
        End If
        If (connectionId = 4) Then
            Me.Ready = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 5) Then
            Me.Error = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 6) Then
            Me.Offline = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 7) Then
            Me.Measuring = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 8) Then
            Me.ZeroStabilize = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 9) Then
            Me.MSCalibrationVisiblity = CType(target,System.Windows.VisualStateGroup)
            Return
        End If
        If (connectionId = 10) Then
            Me.Visible = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 11) Then
            Me.NotVisible = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 12) Then
            Me.FooterBorder = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 13) Then
            Me.TextState = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 14) Then
            Me.TextStabilizationCountDown = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 15) Then
            Me.ButtonConnect = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 16) Then
            Me.ButtonDisconnect = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 17) Then
            Me.ComboBoxMSCalibration = CType(target,System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 18) Then
            Me.HeaderBorder = CType(target,System.Windows.Controls.Border)
            AddHandler Me.HeaderBorder.MouseLeftButtonDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.HeaderBorderMouseLeftButtonDown)
            Return
        End If
        If (connectionId = 19) Then
            Me.HeaderGrid = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 20) Then
            Me.Menu = CType(target,System.Windows.Controls.Menu)
            Return
        End If
        If (connectionId = 21) Then
            Me.MainMenu_A = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 22) Then
            Me.NewSession = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 23) Then
            Me.OpenSession = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 24) Then
            Me.ImportSession = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 25) Then
            Me.SaveSession = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 26) Then
            Me.SaveSessionAs = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 27) Then
            Me.CopyToClipboard = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 28) Then
            Me.ExportToExcel = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 29) Then
            Me.ImportLicenses = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 30) Then
            Me.LicenseInformation = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 31) Then
            Me.SimpleMode = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 32) Then
            Me.ExpertMode = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 33) Then
            Me.ShowMatrix = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 34) Then
            Me.UnitSettings = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 35) Then
            Me.Information = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 36) Then
            Me.CloseApplication = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 37) Then
            Me.ShutdownSystem = CType(target,System.Windows.Controls.MenuItem)
            Return
        End If
        If (connectionId = 38) Then
            Me.ButtonQuickSave = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 39) Then
            Me.ButtonQuickLoad = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 40) Then
            Me.ButtonQuickNew = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 41) Then
            Me.ButtonInformation = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 42) Then
            Me.ButtonMinimize = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 43) Then
            Me.ButtonMaximize = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 44) Then
            Me.ButtonMaximizeIcon = CType(target,System.Windows.Controls.Image)
            Return
        End If
        If (connectionId = 45) Then
            Me.ButtonClose = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 46) Then
            Me.ContentArea = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 47) Then
            Me.ContentDock = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 48) Then
            Me.GridQuickList = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 49) Then
            Me.ButtonListUp = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 50) Then
            Me.ButtonListDelete = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 51) Then
            Me.ButtonListDown = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 52) Then
            Me.NavMeasurements = CType(target,System.Windows.Controls.ListBox)
            Return
        End If
        If (connectionId = 53) Then
            Me.PanelMeasurement = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 54) Then
            Me.GridTabsAndProfiles = CType(target,System.Windows.Controls.DockPanel)
            Return
        End If
        If (connectionId = 55) Then
            Me.RectOverlay1 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 56) Then
            Me.RectBorderLine3 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 57) Then
            Me.RectBorderLine4 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 58) Then
            Me.RectOverlay2 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 59) Then
            Me.RectBorderLine9 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 60) Then
            Me.RectBorderLine10 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 61) Then
            Me.TabButtonMeasure = CType(target,System.Windows.Controls.RadioButton)
            Return
        End If
        If (connectionId = 62) Then
            Me.RectBorderLine5 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 63) Then
            Me.RectBorderLine6 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 64) Then
            Me.TabButtonList = CType(target,System.Windows.Controls.RadioButton)
            Return
        End If
        If (connectionId = 65) Then
            Me.RectBorderLine7 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 66) Then
            Me.RectBorderLine8 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 67) Then
            Me.TabButtonWave = CType(target,System.Windows.Controls.RadioButton)
            Return
        End If
        If (connectionId = 68) Then
            Me.RectOverlay = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 69) Then
            Me.RectBorderLine1 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 70) Then
            Me.RectBorderLine2 = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 71) Then
            Me.ListDisplayProfiles = CType(target,System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 72) Then
            Me.GridError = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 73) Then
            Me.PanelContentAndComments = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 74) Then
            Me.ColumnTabContent = CType(target,System.Windows.Controls.ColumnDefinition)
            Return
        End If
        If (connectionId = 75) Then
            Me.ColumnTabComments = CType(target,System.Windows.Controls.ColumnDefinition)
            Return
        End If
        If (connectionId = 76) Then
            Me.GridComments = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 77) Then
            Me.CheckboxCarryOver = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 78) Then
            Me.TextBoxComment = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 79) Then
            Me.ButtonCustomizeMatrixLayout = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 80) Then
            Me.PopupMatrixLayout = CType(target,System.Windows.Controls.Primitives.Popup)
            Return
        End If
        If (connectionId = 81) Then
            Me.TabContent = CType(target,System.Windows.Controls.Frame)
            Return
        End If
        If (connectionId = 82) Then
            Me.GridSplitterComments = CType(target,System.Windows.Controls.GridSplitter)
            Return
        End If
        If (connectionId = 83) Then
            Me.PanelDeviceSettings = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 84) Then
            Me.PanelDeviceSettingsTransform = CType(target,System.Windows.Media.TranslateTransform)
            Return
        End If
        If (connectionId = 85) Then
            Me.PanelTriggerSources = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 86) Then
            Me.PanelTriggerLevels = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 87) Then
            Me.PanelDynamicStopTrigger = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 88) Then
            Me.PanelWaveModes = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 89) Then
            Me.PanelPrePulse = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 90) Then
            Me.PanelEndOfMeasurementDelay = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 91) Then
            Me.PanelOfflineWarning = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 92) Then
            Me.Toast = CType(target,System.Windows.Controls.Border)
            Return
        End If
        If (connectionId = 93) Then
            Me.FooterShadow = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 94) Then
            Me.HeaderShadow = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
