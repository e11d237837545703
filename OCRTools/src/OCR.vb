' Reads text or barcodes from a bitmap by driving a set of helper objects from one designer
' component. A caller sets properties and an image, then calls Process to run on the calling
' thread or Process_Start to run on a worker thread. Both paths run Processor. Processor calls
' ProcessText in text mode; otherwise it runs a brightness sweep over ProcessBarcode. Text mode
' builds language-specific file paths in SetFiles, loads the networks on first use in
' VerifyNetworks, and classifies each segmented element into page text. Results, progress and
' thread errors are kept in fields that Text, ToString, Progress and ThreadError read back, and
' ActivateFeature together with the mChez flags decides whether a caller gets the real result or
' DemoMessage.
Option Explicit On 

Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Windows.Forms
Imports System.IO
Imports System.Threading
Imports OCRTools.Errors

''' <summary>
''' Sealed component whose helper objects are all created in Reset. SG is passed into the debug,
''' attribute and barcode helpers, so the segmentation output they read is the same object this
''' class fills.
''' </summary>
Public NotInheritable Class OCR
    Inherits System.ComponentModel.Component

    ' Progress Variables
    Private Const PROGRESS_MATRIX As Integer = 5
    ''' <summary>
    ''' PROGRESS_MATRIX (5) plus PROGRESS_SEGMENTATION (20) puts Progress at 25 once vectorization
    ''' and segmentation are done. ProcessProgress then adds up to PROGRESS_REMAINDER (70), so text
    ''' mode reports at most 95 until its Finally block sets 100.
    ''' </summary>
    Private Const PROGRESS_SEGMENTATION As Integer = 20
    Private Const PROGRESS_REMAINDER As Integer = 70
    Private Const PROGRESS_MODULO As Integer = 10

    ' Class Managers
    Private BC As Barcode 'Barcode Object
    ''' <summary>
    ''' Shared segmentation state. Its bitmap, brightness, bar list, page zones and hashed matrices
    ''' are read by DB, AB and BC, and by the sample accessors below.
    ''' </summary>
    Private SG As Segment 'Segment Object
    Private BM As BMP 'Bitmap Object
    Private DB As DBG 'Debug Object
    Private AB As Attributes 'Attribute Object
    Private EL As ExceptionList
    Private GL As Globalizer 'Convert and translate

    ' Property Variables
    Private mPictureBox As Picture ' Picture Object
    Private mListView As ListView
    ''' <summary>
    ''' Activation object. ActivateFeature, Chez, the registration properties and the decryption of
    ''' barcode text all go through it. It must exist before Reset runs, because three helpers take
    ''' it in their constructors.
    ''' </summary>
    Private [AS] As AutoScaleImage 'Activation
    Private CZ As Chez
    Private components As System.ComponentModel.Container
    ''' <summary>
    ''' Result of the last run. ProcessText and ProcessBarcode clear it or overwrite it with
    ''' DemoMessage, and Processor clears it at the start of every run.
    ''' </summary>
    Private mText As String 'Barcode
    ''' <summary>
    ''' Running element total, updated after each section of a text run and exposed by Count.
    ''' </summary>
    Private mTextCount As Integer

    ' Filter Properties
    Private mThinCharacters As Boolean ' Cursive characters - used in segmentation

    ' Standard Properties
    Private mStatistics As Boolean ' Determine if we insert data into a class
    ''' <summary>
    ''' Set to True only by Chez. Text, ToString and both demo checks treat a True value as
    ''' unlocking real output.
    ''' </summary>
    Private mChez As Boolean
    ''' <summary>
    ''' Set to True only by Chez2. It has the same effect on output as mChez.
    ''' </summary>
    Private mChez2 As Boolean
    Private mBitmapImageFile As String
    ''' <summary>
    ''' Image that is processed. BitmapImage, BitmapImageFile, SetRegion and SetSampleColor replace
    ''' it, and both processing paths hand it to SG.SegmentBitmap.
    ''' </summary>
    Private mBitmap As Bitmap 'Main Bitmap object
    Private mDemoImage As Bitmap
    Private mColorContrast As Integer
    Private mFontColor As Color
    ''' <summary>
    ''' Worker thread created by Process_Start. It is public so a caller can join it or check
    ''' whether it is still alive.
    ''' </summary>
    Public Process_Thread As Thread
    ''' <summary>
    ''' Abort request. The element and bar loops check it between items. Process_Abort also copies
    ''' it to SG and BC.
    ''' </summary>
    Private mAbort As Boolean
    Private mProgress As Integer
    ''' <summary>
    ''' Error state for worker-thread runs. The exception handlers store the message here instead of
    ''' throwing when mThreadProcessing is True.
    ''' </summary>
    Private mThreadError As Boolean
    Private mThreadErrorMessage As String
    ''' <summary>
    ''' True for Process_Start and False for Process. It decides whether failures in Processor and
    ''' ProcessBarcode are thrown or stored.
    ''' </summary>
    Private mThreadProcessing As Boolean
    Private mLanguage As LanguageType
    ''' <summary>
    ''' Prefix chosen by the last SetFiles call.
    ''' </summary>
    Private mLanguageName As String ' Root Name of files
    ''' <summary>
    ''' Folder placed in front of every data file path by SetPathFile. When it is blank, paths stay
    ''' relative to the working directory.
    ''' </summary>
    Private mDefaultFolder As String
    ''' <summary>
    ''' One file prefix per language. SetFiles picks one of these from Language, and English is the
    ''' fallback.
    ''' </summary>
    Private mEnglishPrefix As String
    Private mSpanishPrefix As String
    Private mItalianPrefix As String
    Private mFrenchPrefix As String
    Private mGermanPrefix As String
    Private mSwedishPrefix As String

    ' Files
    Private mTrainingPathFile As String 'Filename of training file with path
    Private mTrainingFileName As String 'Training file name
    Private mTrainingExtension As String 'Training file name extension
    Private mCharacterSetPathFile As String
    Private mCharacterSetFileName As String 'Character Set file name
    Private mCharacterSetExtension As String 'Character Set file name extension
    ''' <summary>
    ''' Character set map file name with prefix and extension but without the folder.
    ''' </summary>
    Private mCharacterSetFile As String
    Private mCharacterSetNetworkFileName As String 'Network file name
    Private mUpperCaseNetworkFileName As String 'Network file name
    Private mLowerCaseNetworkFileName As String 'Network file name
    Private mNumericNetworkFileName As String 'Network file name
    Private mSpecialNetworkFileName As String 'Network file name
    Private mNetworkExtension As String 'Network file name extension
    ''' <summary>
    ''' Full network paths. SetFiles rebuilds them on every processing run and after
    ''' InitializeMemory.
    ''' </summary>
    Private mUpperCaseNetworkPathFile As String
    Private mLowerCaseNetworkPathFile As String
    Private mNumericNetworkPathFile As String
    Private mSpecialNetworkPathFile As String ' special characters networks
    Private mCharacterSetNetworkPathFile As String ' Complete Network

    ' Character Set Analysis
    Private mUpperCaseAnalyze As Boolean 'True --> analyze upper case characters
    Private mLowerCaseAnalyze As Boolean 'True --> analyze loewr case characters
    Private mNumericAnalyze As Boolean 'True --> analyze number characters
    Private mSpecialCharacterAnalyze As Boolean 'True --> analyze special characters
    ''' <summary>
    ''' The four case networks. VerifyNetworks loads each one only when its Analyze flag is set, and
    ''' InitializeMemory disposes them when DefaultFolder or Language changes.
    ''' </summary>
    Private mUpperCaseCharacterNetwork As Engine
    Private mLowerCaseCharacterNetwork As Engine
    Private mNumericCharacterNetwork As Engine
    Private mSpecialCharacterNetwork As Engine
    ''' <summary>
    ''' Whole-character-set network. It is loaded first because its MP map is passed to every case
    ''' network, and it breaks ties between case winners.
    ''' </summary>
    Private mCharacterSetNetwork As Engine

    ' Default Barcode Properties
    Private mBarcodeType As BarcodeTypes
    Private mErrorCorrection As ErrorCorrectionTypes
    Private mFormatType As FormatType 'Vertical or Horizontal
    Private mOCRType As OCRType 'Barcode, Text or Results
    Private mProcessType As ProcessType
    Private mZoneType As ZoneType
    ''' <summary>
    ''' Defaults that ErrorCorrection swaps in when it switches between None and IterateBrightness.
    ''' </summary>
    Private mBrightnessDefault As Double
    Private mBrightnessCorrectionDefault As Double
    Private mBrightnessCorrectionMarginDefault As Double
    Private mBrightnessCorrectionMarginIncrementsDefault As Double
    ''' <summary>
    ''' Each brightness value is stored twice. The _Format field keeps the user scale (1 to 9.9)
    ''' that the getter returns, and the plain field keeps that value divided by 10, which is what
    ''' segmentation uses.
    ''' </summary>
    Private mBrightness_Format As Double
    Private mBrightness As Double
    Private mBrightnessMargin_Format As Double 'Delta to change the brightness to
    Private mBrightnessMargin As Double 'Delta to change the brightness to
    Private mBrightnessMarginIncrements_Format As Double 'Delta to change the brightness to
    Private mBrightnessMarginIncrements As Double 'Delta to change the brightness to
    Private mDisplayErrors As Boolean 'True --> include characters in error
    ''' <summary>
    ''' Copied into BC on every barcode pass and by the ErrorCharacter setter.
    ''' </summary>
    Private mErrorCharacter As Char

    ''' <summary>
    ''' Switches that enable the optional stages of text recognition in ProcessText and
    ''' ProcessElement.
    ''' </summary>
    Private mUseAttributeAnalysis As Boolean
    Private mUseExceptionAnalysis As Boolean
    Private mUseZoneAnalysis As Boolean
    Private mUseStatisticalAnalysis As Boolean
    Private mUseCompleteCharacterSetAnalysis As Boolean

    ''' <summary>
    ''' The activation object is made first. Without a registration it refuses, and the component
    ''' is not created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' [AS] and CZ are created before Reset because the DBG, Attributes and Barcode
        ' constructors receive [AS].
        [AS] = New AutoScaleImage()
        CZ = New Chez()
        Reset()
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    ''' <summary>
    ''' Builds the helper objects. Each one receives the product of the current day and month
    ''' numbers, the same value that Chez later expects as pZ. Any failure becomes an
    ''' OCR_LoadException, so the constructor fails.
    ''' </summary>
    Private Sub Reset()
        Try
            ' SG is built first because DB, AB and BC are given this instance.
            SG = New Segment(DateTime.Now.Day * DateTime.Now.Month)
            BM = New BMP(DateTime.Now.Day * DateTime.Now.Month)
            DB = New DBG([AS], SG, DateTime.Now.Day * DateTime.Now.Month)
            AB = New Attributes([AS], SG, DateTime.Now.Day * DateTime.Now.Month)
            BC = New Barcode([AS], SG, DateTime.Now.Day * DateTime.Now.Month)
            EL = New ExceptionList
        Catch ex As Exception
            Throw New OCR_LoadException("Failure on OCR Startup" & "-" & ex.Message)
        End Try
    End Sub
    ' Reset

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Standard dispose method used with IDiposible Interface
        If disposing Then
            ' Only the designer container is released here. The Engine objects are disposed only
            ' through InitializeMemory.
            If Not (components Is Nothing) Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    ' Dispose

    Public Function Process_Start() As Thread
        'Starts ocr on a thread.
        Try
            ' Clears abort flags left over from a previous run before the thread starts, so a
            ' stale abort cannot stop the new run at once.
            mAbort = False ' Turn off our Flags on each iteration
            SG.Abort = False
            BC.Abort = False
            ' With mThreadProcessing True, Processor stores its failures in ThreadError and
            ' ThreadErrorMessage, because an exception on the worker thread would not reach the
            ' caller.
            mThreadProcessing = True ' Turn on thread processing
            mThreadError = False ' Turn off thread error flag
            mThreadErrorMessage = ""
            ' The thread runs Processor. A caller polls Progress, which the Finally blocks set to
            ' 100, and then reads ThreadError and Text.
            Process_Thread = New Thread(AddressOf Processor)
            Process_Thread.Start()
            Return Process_Thread
        Catch ex As Exception
            ' If the thread cannot be created or started, the error is recorded in the same fields
            ' a worker failure would use, and the caller receives Nothing.
            mThreadError = True
            mThreadErrorMessage = "Process Thread Error" & "-" & ex.Message
            Return Nothing
        End Try
    End Function
    ' ProcessStart

    Public Sub Process_Abort(ByVal pThread As Thread)
        'Aborts ocr thread
        mAbort = True
        ' The flag is raised on SG and BC as well as here, so both helpers see the request.
        ' ProcessBarcode then returns False and ProcessText exits at the next word.
        SG.Abort = True
        BC.Abort = True
    End Sub
    ' Process_Abort

    Public Sub Process()
        ' Runs the ocr process on the calling thread
        Try
            ' Running on the caller's thread with mThreadProcessing False makes Processor rethrow
            ' as OCR_Exception. This handler then wraps that exception once more, unless an abort
            ' was requested.
            mThreadProcessing = False
            mThreadError = False
            mThreadErrorMessage = ""
            Processor()
        Catch ex As Exception
            If Abort = False Then
                Throw New OCR_Exception("OCR_Process" & "-" & ex.Message)
            End If
        End Try
    End Sub
    ' Process


#Region "*** Matrix Functions ***"

    ' Matrix functions used by 3rd party apps
    Public Function ToBitmap() As Bitmap
        Try
            ' Feature 2 passes whenever QuickVerify passes, whatever the ProductID. On failure a
            ' 1×1 bitmap is returned instead of an exception.
            If ActivateFeature(2) = False Then Return New Bitmap(1, 1)
            Return SG.ToBitmap
        Catch ex As Exception
            Throw New OCR_BitmapException("Error Bitmap" & "-" & ex.Message)
        End Try
    End Function
    ' ToBitmap

    Public Function OriginalSample(ByVal i As Integer) As Vector
        Try
            ' i is the key into SG's hashed tables, the same value an element carries in
            ' HashTableIndex.
            If ActivateFeature(2) = False Then Return New Vector(1, 1)
            Return SG.HashedOriginalMatrix(i)
        Catch ex As Exception
            Throw New OCR_LoadException("Original Sample" & "-" & ex.Message)
        End Try
    End Function
    ' OriginalSample
    Public Function OriginalSampleBitmap(ByVal i As Integer) As Bitmap
        Try
            If ActivateFeature(2) = False Then Return New Bitmap(1, 1)
            Dim cV As Vector = SG.HashedOriginalMatrix(i)
            Return cV.GetBitmap
        Catch ex As Exception
            Throw New OCR_BitmapException("OriginalSampleBitmap" & "-" & ex.Message)
        End Try
    End Function
    ' OriginalSampleBitmap
    Public Function ReducedSampleBitmap(ByVal i As Integer) As Bitmap
        Try
            ' Feature 0 requires ProductID 0 or 2 and a passing QuickVerify. Without them the
            ' caller gets a 1×1 placeholder.
            If ActivateFeature(0) = False Then Return New Bitmap(1, 1)
            Dim cV As Vector = SG.HashedSampleMatrix(i)
            Return cV.GetBitmap
        Catch ex As Exception
            Throw New OCR_BitmapException("ReducedSampleBitmap" & "-" & ex.Message)
        End Try
    End Function
    ' ReducedSampleBitmap
    Public Function ReducedSample(ByVal i As Integer) As Vector
        Try
            If ActivateFeature(0) = False Then Return New Vector(1, 1)
            Return SG.HashedSampleMatrix(i)
        Catch ex As Exception
            Throw New OCR_LoadException("Reduced Sample" & "-" & ex.Message)
        End Try
    End Function
    ' ReducedSample
    Public Function OriginalSampleString(ByVal i As Integer) As String
        Try
            ' Returns an empty string instead of throwing when feature 0 is not available.
            If ActivateFeature(0) = False Then Return ""
            Dim cV As Vector = SG.HashedOriginalMatrix(i)
            Return cV.PrintRTF
        Catch ex As Exception
            Throw New OCR_LoadException("String Original Sample" & "-" & ex.Message)
        End Try
    End Function
    ' OriginalSampleString
    Public Function ThinnedSampleString(ByVal i As Integer) As String
        Try
            If ActivateFeature(0) = False Then Return ""
            Dim cV As Vector = SG.HashedOriginalMatrix(i)
            Return cV.PrintRTF
        Catch ex As Exception
            Throw New OCR_LoadException("String Thinned Sample" & "-" & ex.Message)
        End Try
    End Function
    ' ThinnedSampleString
    Public Function ReducedSampleString(ByVal i As Integer) As String
        Try
            If ActivateFeature(0) = False Then Return ""
            Dim cV As Vector = SG.HashedSampleMatrix(i)
            Return cV.PrintRTF
        Catch ex As Exception
            Throw New OCR_Exception(ex.Message)
        End Try
    End Function
    ' ReducedSampleString
    Public Function ReducedSampleToString(ByVal i As Integer) As String
        Try
            If ActivateFeature(0) = False Then Return ""
            Dim cV As Vector = SG.HashedSampleMatrix(i)
            Return cV.ToString
        Catch ex As Exception
            Throw New OCR_Exception(ex.Message)
        End Try
    End Function
    ' ReducedSampleToString
    Public Function SetSampleColor(ByVal X1 As Integer, _
                ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) _
                As Bitmap
        Try
            ' The colored result replaces mBitmap, so a later Process call works on the modified
            ' image.
            If ActivateFeature(1) = False Then Return New Bitmap(1, 1)
            mBitmap = BM.SetSampleColor(mBitmap, X1, Y1, X2, Y2)
            Return mBitmap
        Catch ex As Exception
            Throw New OCR_Exception(ex.Message)
        End Try
    End Function
    ' BitmapSetSampleColor
    Public Function SetRegion(ByVal pX As Integer, ByVal pY As Integer, _
                ByVal pWidth As Integer, ByVal pHeight As Integer) As Boolean
        'Overlay of Macro Page to specific cursor positions.
        Try
            ' Crops from BitmapImage, which is mBitmap itself, so each call crops the current
            ' image further. No feature check is made, and any failure returns False.
            mBitmap = BM.SetBitmapRegion(BitmapImage, pX, pY, pWidth, pHeight)
            Return True
        Catch
            Return False
        End Try
    End Function
    ' SetRegion
    Public Sub GetSectionList(ByRef pList As ComboBox)
        ' Return a list of sections in listbox
        If ActivateFeature(0) = False Then Exit Sub
        ' Fills the combo box from the section list built by the last text run and selects the
        ' first section when there is one.
        pList.Items.Clear()
        Dim S As Page.Section
        For Each S In SG.PG.SectionList
            pList.Items.Add(S)
        Next S
        If pList.Items.Count > 0 Then pList.SelectedIndex = 0
    End Sub
    ' GetSectionList

    Public Function DrawZones(ByVal pZoneType As ZoneType) As Bitmap
        Try
            ActivateFeature(0)
            ' Each zone type returns the matching debug bitmap from SG. A zone type not listed
            ' returns a 1×1 bitmap.
            If pZoneType = ZoneType.Page Then Return SG.DebugSegmentPageBitmap
            If pZoneType = ZoneType.Section Then Return SG.DebugSegmentSectionBitmap
            If pZoneType = ZoneType.Row Then Return SG.DebugSegmentRowBitmap
            If pZoneType = ZoneType.Word Then Return SG.DebugSegmentWordBitmap
            If pZoneType = ZoneType.Column Then Return SG.DebugSegmentColumnBitmap
            Return New Bitmap(1, 1)
        Catch ex As Exception
            Throw New OCR_BitmapException("Error Bitmap Zones" & "-" & ex.Message)
        End Try
    End Function
    ' DrawZones

    Public Function GetCharacterMap() As Mapping
        'Load a character map
        Try
            ' Reads the map from the path set by the last SetFiles. Any failure, such as a missing
            ' file, returns Nothing.
            Dim MS As New MappingSerialize
            Dim MP As Mapping
            MP = MS.ReadFromFile(mCharacterSetPathFile)
            Return MP
        Catch
            Return Nothing
        End Try
    End Function
    ' GetCharacterMap

    Public Sub GetCharacterSet(ByVal pListView As ListView)
        'Load a character map
        Try
            ' SetFiles runs first so the map path matches the current Language and DefaultFolder,
            ' not the values from the last processing run.
            SetFiles()
            Dim M As New Manager(DB)
            M.AllCharacterMapPathFile = mCharacterSetPathFile
            M.GetCharacterSet(pListView)
        Catch ex As Exception
            Throw New OCR_LoadException(ex.Message)
        End Try
    End Sub
    ' GetCharacterSet
    Public Sub SetCharacterSet(ByVal pListView As ListView)
        'Save Selection of a character set to file
        Try
            SetFiles()
            Dim M As New Manager(DB)
            M.AllCharacterMapPathFile = mCharacterSetPathFile
            M.SetCharacterSet(pListView)
        Catch ex As Exception
            Throw New OCR_LoadException(ex.Message)
        End Try
    End Sub
    ' SetCharacterSet

    Public Sub SetListViewZones(ByVal pListView As ListView, ByVal pZoneType As ZoneType)
        'Populates a ListView control with zone data
        Try
            ' Zone data exists only in text mode. In barcode mode the list view is left untouched.
            If OCRType = OCRType.Text Then
                mListView = pListView
                mListView.Items.Clear()
                DB.InitializeListView(mListView)
                DB.SetListViewHeaderOCRZones(mListView)
                DB.SetListViewDataOCRZones(mListView, pZoneType)
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Throw New OCR_LoadException("SetListViewZones" & "-" & ex.Message)
        End Try
    End Sub
    ' SetListViewZones

    Public Sub SetListViewResults(ByVal pListView As ListView)
        'Populates a ListView control with OCR data
        '1 ) MicroOCR - Results for each pattern that was analyzed
        '2) MacroOCRBarcode - Results for each pattern that was analyzed
        '3) MacroOCRBarcode - Bar Attribute data for each bar used.
        Try
            ' Text mode lists the per-element recognition results, and barcode mode lists the bar
            ' attributes from the last pass.
            If OCRType = OCRType.Text Then
                mListView = pListView
                mListView.Items.Clear()
                DB.InitializeListView(mListView)
                DB.SetListViewHeaderOCRResults(mListView)
                DB.SetListViewDataOCRResults(mListView)
            Else
                mListView = pListView
                mListView.Items.Clear()
                DB.InitializeListView(pListView)
                DB.SetListViewHeadersBar(pListView)
                DB.LoadBarListView(pListView)
            End If
        Catch ex As Exception
            Throw New OCR_LoadException("SetListViewResults" & "-" & ex.Message)
        End Try
    End Sub
    ' SetListViewResults

    Public Sub SetListViewBarcode(ByVal pListView As ListView)
        'Edit Bar Attributes
        Try
            mListView = pListView
            mListView.Items.Clear()
            DB.InitializeListView(pListView)
            DB.SetListViewHeadersBar(pListView)
            DB.LoadBarListView(pListView)
        Catch ex As Exception
            Throw New OCR_LoadException("SetListViewBarcode" & "-" & ex.Message)
        End Try
    End Sub
    ' SetListViewBarcode

    Public Sub SetListViewBar(ByVal pListView As ListView)
        Try
            mListView = pListView
            mListView.Items.Clear()
            DB.InitializeListView(pListView)
            DB.SetListViewHeadersBar2(pListView)
            ' Both segment data views are loaded into the same list one after the other, so the
            ' rows of the first view come first.
            DB.LoadBarListView2(pListView, SG.SegementDataView1)
            DB.LoadBarListView2(pListView, SG.SegementDataView2)
        Catch ex As Exception
            Throw New OCR_LoadException("SetListViewBar" & "-" & ex.Message)
        End Try
    End Sub
    ' SetListViewBar

    Public Sub SetListView3(ByVal pListView As ListView)
        'Edit Bar Attributes
        Try
            Dim cOCRType As OCRType
            ' Only stores and clears the given ListView.
            mListView = pListView
            mListView.Items.Clear()
            cOCRType = OCRType
        Catch ex As Exception
            Throw New OCR_LoadException("SetListView3" & "-" & ex.Message)
        End Try
    End Sub
    ' SetListView3

#End Region

#Region "*** Security ***"

    ''' <summary>
    ''' Verification entry point for a calling form. It returns True only when the quick check fails
    ''' and the full check passes (iCheck = 1).
    ''' </summary>
    Public Function Chez(ByVal pC As Object, ByVal pZ As Integer) As Boolean
        'Security function
        Dim bQuick As Boolean = False
        Dim bFull As Boolean = False
        Dim iCheck As Integer = -1

        [AS].Encrypt(" ")
        Dim bFunction As Boolean = False
        Try
            Dim F As Form
            F = pC
            If F Is Nothing Then Throw New OCR_LoadException(myStrings(42)) 'conjured object by name
            ' pZ must equal the day times month product that Reset also uses. OrderID and the
            ' form's visibility, name, caption and tag must all match expected values. Any
            ' mismatch or null access ends in the Catch, which throws a fixed load exception.
            If OrderID <> "666" OrElse _
                pZ <> DateTime.Now.Day * DateTime.Now.Month OrElse _
                F.Visible = False OrElse _
                F.Name.ToString.Trim <> myStrings(52) OrElse _
                F.Text.ToString.Trim <> myStrings(70) OrElse _
                F.Tag.ToString.Trim <> myStrings(81) Then Throw New OCR_LoadException(myStrings(64)) 'conjured object by attributes
            ' The quick result is checked before the full result in the Finally mapping below, so
            ' a passing quick check gives iCheck -1 whatever the full check returns.
            bQuick = [AS].QuickVerify()
            bFull = [AS].Verify()
        Catch
            Throw New OCR_LoadException(myStrings(65)) 'Hack is suspected
        Finally
            'Verify logic
            If bQuick = False And bFull = True Then
                iCheck = 1 'Partial verification
            Else
                If bQuick = False And bFull = False Then
                    iCheck = 0 'Trial mode
                Else
                    If bQuick = True Then
                        iCheck = -1 'Verified
                    End If
                End If
            End If
            If iCheck >= 0 Then mChez = True
            If iCheck = 1 Then bFunction = True

        End Try

        Return bFunction

    End Function
    ' Chez

    Public Function Chez2(ByVal pC As Object, ByVal pZ As Integer) As Boolean
        Dim bQuick As Boolean = False
        Dim bFull As Boolean = False
        Dim iCheck As Integer = -1
        [AS].Encrypt(" ")
        Dim bFunction As Boolean = False
        Try
            Dim F As Form
            F = pC
            If F Is Nothing Then Throw New OCR_LoadException(myStrings(43)) 'conjured object by name
            ' Unlike Chez, the token here includes the year, and the form must have exactly four
            ' controls and four MDI children. Substring(0, 55) throws for a caption shorter than
            ' 55 characters, which the Catch turns into the load exception.
            If [AS].OrderID <> "777" OrElse _
                pZ <> DateTime.Now.Day * DateTime.Now.Month * DateTime.Now.Year OrElse _
                F.Name.ToString.Trim <> myStrings(54) OrElse _
                F.Controls.Count <> 4 OrElse F.MdiChildren.Length <> 4 OrElse _
                F.Text.Substring(0, 55) <> myStrings(69) OrElse _
                F.Tag.ToString.Trim <> myStrings(76) Then Throw New OCR_LoadException(myStrings(64)) 'conjured object by attributes
            bQuick = [AS].QuickVerify()
            bFull = [AS].Verify()
        Catch
            Throw New OCR_LoadException(myStrings(66)) 'Hack is suspected
        Finally
            'Detect logic
            If bQuick = False And bFull = True Then
                iCheck = 1
            Else
                If bQuick = False And bFull = False Then
                    iCheck = 0
                Else
                    If bQuick = True Then
                        iCheck = -1 'Verified
                    End If
                End If
            End If
            If iCheck >= 0 Then mChez2 = True
            If iCheck = 1 Then bFunction = True
        End Try
        Return bFunction
    End Function
    ' Chez2

#End Region

#Region "*** Training ***"

    ''' <summary>
    ''' Returns True without reading any file when exception analysis is off. Otherwise it returns
    ''' the result of loading the training file at the path SetFiles built.
    ''' </summary>
    Public Function VerifyTraining() As Boolean
        Dim lFlag As Boolean = True
        If mUseExceptionAnalysis = False Then Return lFlag
        Try
            lFlag = EL.DeSerializeExceptions(mTrainingPathFile)
            Return lFlag
        Catch ex As Exception
            Throw New OCR_LoadException("Training list" & "-" & ex.Message)
        End Try
    End Function
    ' VerifyTraining

#End Region

#Region "*** Collection of Classes ***"

    ''' <summary>
    ''' The networks load on first use only: each stays loaded between runs until InitializeMemory
    ''' disposes it. The method returns True or throws.
    ''' </summary>
    Public Function VerifyNetworks() As Boolean
        'Argument Check
        Try
            ' The character set network is loaded first, from its network file and the map file.
            ' Each case network then reuses its MP map, so all codes refer to one mapping.
            If mCharacterSetNetwork Is Nothing Then
                mCharacterSetNetwork = New Engine(DateTime.Now.Day * DateTime.Now.Month, mCharacterSetNetworkPathFile, mCharacterSetPathFile)
                AB.CharacterSetNetwork = mCharacterSetNetwork
            End If
            ' Case networks are loaded only for enabled case types. ProcessUpperCase and the other
            ' case methods check the same flags, so a disabled network is never used.
            If mUpperCaseAnalyze = True Then
                If mUpperCaseCharacterNetwork Is Nothing Then
                    mUpperCaseCharacterNetwork = New Engine _
                        (DateTime.Now.Day * DateTime.Now.Month, mUpperCaseNetworkPathFile, mCharacterSetNetwork.MP)
                    AB.UpperCaseCharacterNetwork = mUpperCaseCharacterNetwork
                End If
            End If
            If mLowerCaseAnalyze = True Then
                If mLowerCaseCharacterNetwork Is Nothing Then
                    mLowerCaseCharacterNetwork = New Engine _
                        (DateTime.Now.Day * DateTime.Now.Month, mLowerCaseNetworkPathFile, mCharacterSetNetwork.MP)
                    AB.LowerCaseCharacterNetwork = mLowerCaseCharacterNetwork
                End If
            End If
            If mNumericAnalyze = True Then
                If mNumericCharacterNetwork Is Nothing Then
                    mNumericCharacterNetwork = New Engine _
                        (DateTime.Now.Day * DateTime.Now.Month, mNumericNetworkPathFile, mCharacterSetNetwork.MP)
                    AB.NumericCharacterNetwork = mNumericCharacterNetwork
                End If
            End If
            If mSpecialCharacterAnalyze = True Then
                If mSpecialCharacterNetwork Is Nothing Then
                    mSpecialCharacterNetwork = New Engine _
                        (DateTime.Now.Day * DateTime.Now.Month, mSpecialNetworkPathFile, mCharacterSetNetwork.MP)
                    AB.SpecialCharacterNetwork = mSpecialCharacterNetwork
                End If
            End If
        Catch ex As Exception
            Throw New OCR_LoadException("Verify Network" & "-" & ex.Message)
        End Try
        Return True
    End Function
    ' VerifyNetworks

    Public Sub SetFiles()
        'Language specific file names
        Dim cLanguage As String = mEnglishPrefix
        ' A Language value not listed keeps the English prefix set on the declaration line.
        If Language = LanguageType.English Then
            cLanguage = mEnglishPrefix
        ElseIf Language = LanguageType.Spanish Then
            cLanguage = mSpanishPrefix
        ElseIf Language = LanguageType.French Then
            cLanguage = mFrenchPrefix
        ElseIf Language = LanguageType.German Then
            cLanguage = mGermanPrefix
        ElseIf Language = LanguageType.Italian Then
            cLanguage = mItalianPrefix
        ElseIf Language = LanguageType.Swedish Then
            cLanguage = mSwedishPrefix
        End If

        ' Each path is prefix_name.extension under DefaultFolder. For example, folder "Data",
        ' prefix "EN", name "Upper" and extension "net" give "Data\EN_Upper.net".
        mTrainingPathFile = SetPathFile(cLanguage, mTrainingFileName, mTrainingExtension)
        mCharacterSetPathFile = SetPathFile(cLanguage, mCharacterSetFileName, mCharacterSetExtension)
        mUpperCaseNetworkPathFile = SetPathFile(cLanguage, mUpperCaseNetworkFileName, mNetworkExtension)
        mLowerCaseNetworkPathFile = SetPathFile(cLanguage, mLowerCaseNetworkFileName, mNetworkExtension)
        mNumericNetworkPathFile = SetPathFile(cLanguage, mNumericNetworkFileName, mNetworkExtension)
        mSpecialNetworkPathFile = SetPathFile(cLanguage, mSpecialNetworkFileName, mNetworkExtension)
        mCharacterSetNetworkPathFile = SetPathFile(cLanguage, mCharacterSetNetworkFileName, mNetworkExtension)
        ' Same name as the character set path but without the folder.
        mCharacterSetFile = cLanguage & "_" & mCharacterSetFileName & "." & mCharacterSetExtension
        mLanguageName = cLanguage

    End Sub
    ' SetFiles

#End Region

#Region "Processing"
    Private Sub Processor()
        ' Saves the user brightness so the Finally block can restore it after the sweep has
        ' changed Brightness.
        Dim lBrightness As Double = Brightness
        Dim lBarLists As New ArrayList
        Try
            mText = ""
            mAbort = False
            SG.Abort = False
            BC.Abort = False
            mProgress = 0
            Dim bCheck As Boolean = False
            Dim bData As Boolean = False
            ' Paths are rebuilt before every run so that Language or DefaultFolder changes take
            ' effect.
            SetFiles()
            If OCRType = OCRType.Text Then
                ProcessText() 'Text
            Else
                'Process multiple bar lists
                Dim cB As Double = Brightness + BrightnessMargin
                BC.Status = 1

                ' Keeps the bound inside the range the Brightness setter accepts.
                If cB > 10 Then
                    cB = 9.9
                End If

                Dim iB As Double
                iB = lBrightness
                While (iB <= cB)
                    ' The setter also updates mBrightness and SG.Brightness, which ProcessBarcode
                    ' reads, so each pass segments at the new level.
                    Brightness = iB
                    bData = ProcessBarcode()
                    If bData = True Then bCheck = True
                    'Add().  We only add lists with values.
                    Add(lBarLists, SG.BarList)
                    'Exit loop if we have a list or empty list with no margins.
                    If bCheck = True Or BrightnessMargin <= 0 Or BrightnessMarginIncrements <= 0 Then Exit While
                    iB += BrightnessMarginIncrements
                End While

                'Now check if we have data or multiple arrays
                If bCheck = False Then
                    ' Qualify runs only when no pass succeeded and at least two non-empty lists
                    ' were collected. In that case it picks the best list.
                    If lBarLists.Count > 1 Then Qualify(lBarLists)
                End If

            End If

        Catch ex As Exception
            ' A synchronous run rethrows and a worker run records the message. An aborted run
            ' records nothing, so abort failures are silent.
            If mAbort = False And mThreadProcessing = False Then
                Throw New OCR_Exception("OCR_ProcessThread" & "-" & ex.Message)
            Else
                If mAbort = False Then
                    mThreadError = True
                    mThreadErrorMessage = "OCR_ProcessThread" & "-" & ex.Message
                End If
            End If
        Finally
            ' Restores the caller's brightness even after an abort or an error.
            Brightness = lBrightness
        End Try

    End Sub
    ' Processor

    Private Function Qualify(ByVal pList As ArrayList) As Boolean
        ' Picks the best bar list from the sweep. More No_Error bars wins. On a tie the longer
        ' list wins, and on a further tie the lower lInvalid wins. lInvalid holds the InvalidCount
        ' of the last bar scanned in each list.
        Dim lCount As Integer = 0
        Dim lValid As Integer = 0
        Dim lInvalid As Integer = 0
        Dim lSelect As Integer = 0
        Dim lValidT As Integer = 0
        Dim lInvalidT As Integer = 0
        Dim lCountT As Integer = 0
        Dim lSearchIndex As Integer = 0
        Dim lSearchIndex2 As Integer = 0

        Dim cR As RowStatisticBar

        Try
            lSelect = -1
            lSearchIndex = 0

            While lSearchIndex < pList.Count
                Dim aRow As ArrayList = pList.Item(lSearchIndex)
                lCount = aRow.Count
                lValid = 0
                lInvalid = 0
                lSearchIndex2 = 0
                While lSearchIndex2 < aRow.Count
                    cR = aRow.Item(lSearchIndex2)
                    If cR.StatusCode = StatusCodeTypes.No_Error Then lValid += 1
                    lInvalid = cR.InvalidCount
                    lSearchIndex2 += 1
                End While
                ' The first list is always taken as the starting choice. For example, list A with
                ' 3 valid bars out of 5 loses to list B with 3 valid out of 6.
                If lSearchIndex = 0 Or (lValid > lValidT) Or (lValid = lValidT And lCount > lCountT) Or _
                    (lValid = lValidT And lCount = lCountT And lInvalid < lInvalidT) Then
                    lSelect = lSearchIndex
                    lCountT = lCount
                    lValidT = lValid
                    lInvalidT = lInvalid
                End If
                lSearchIndex += 1
            End While

            ' The chosen list replaces SG.BarList, so BC.Text and the bar list views show that
            ' brightness level's bars.
            SG.BarList = pList.Item(lSelect)
            Return True
        Catch
            Return False
        End Try

    End Function
    ' Qualify

    Private Function Add(ByVal pList As ArrayList, ByVal pBarList As ArrayList) As Boolean
        ' An empty list is not stored, but it still counts as success.
        If pBarList.Count = 0 Then Return True
        Try
            'Remove bars that are set to be deleted.
            For cI As Integer = pBarList.Count - 1 To 0 Step -1
                Dim cB As RowStatisticBar = pBarList.Item(cI)
                If cB.Deleted = True Then pBarList.RemoveAt(cI)
            Next
            ' A list whose bars were all deleted is not stored either.
            If pBarList.Count > 0 Then
                pList.Add(pBarList)
            End If
            Return True
        Catch ex As Exception
            Dim cE As String
            cE = ex.Message
            Return False
        End Try
    End Function
    ' Add
#End Region

#Region "Barcode Processing"
    ''' <summary>
    ''' Runs one barcode pass at the current brightness and returns True when at least one bar
    ''' decoded or post-validated.
    ''' </summary>
    Public Function ProcessBarcode() As Boolean
        Dim lBarProcess As Boolean = False
        Dim lBarProcessT As Boolean = False
        Dim lBarFunction As Boolean = False
        Dim lBarContinue As Boolean = False
        Dim lProgressModulo As Integer
        Dim bAuth As Boolean

        mProgress = 0

        Try

            ' Security verification
            If ActivationBarcode() = True Then
                If ActivationKey.Trim.Length > 0 Then
                    bAuth = CZ.VerifyActivationKey(ProductName, RegistrationCodes, ActivationKey)
                    If bAuth = False Then
                        ' Clear all other properties
                        RegistrationCodes = ""
                        [AS].Verify()
                    End If
                Else
                    ' Clear all other properties
                    RegistrationCodes = ""
                    [AS].Verify()
                End If
            End If

            SG.DebugTime(LABEL_50)

            ' Debug collection in SG follows the Statistics property on every pass.
            If mStatistics = True Then
                SG.SetDebug = True
            Else
                SG.SetDebug = False
            End If

            SG.SegmentBitmap = mBitmap
            SG.Brightness = mBrightness

            ' The image is vectorized before bar scanning. Bars are then sorted before BC merges
            ' them and computes masks.
            SG.ToVector()

            mProgress = PROGRESS_MATRIX

            SG.GetAllBars_Dynamic_ScanHorizontal()
            SG.BarList.Sort()

            mProgress += PROGRESS_SEGMENTATION

            ' Abort flags are cleared again here. BC receives the barcode type and error character
            ' before merging so that both apply to this pass.
            SG.Abort = False
            BC.Abort = False
            BC.BarcodeType = mBarcodeType
            BC.ErrorCharacter = mErrorCharacter
            BC.MergeBarcodes()
            BC.CalculateBarcodeMasks()

            ' After vectorization and segmentation mProgress is 25, so the bars share the
            ' remaining 75. For example, 40 bars gives 75 \ 40 = 1 per bar. With 100 bars the
            ' result is 0 and is raised to 1. An empty BarList skips the division, so the pass
            ' returns False and the sweep goes on to the next level.
            If SG.BarList.Count > 0 Then lProgressModulo = (100 - mProgress) \ SG.BarList.Count
            If lProgressModulo <= 0 Then lProgressModulo = 1
            Dim I As Integer = 0
            Dim cBar As RowStatisticBar

            While I < SG.BarList.Count
                lBarProcessT = False
                lBarProcess = False
                cBar = SG.BarList(I)
                lBarFunction = BC.ProcessOneBarcode(cBar)
                lBarContinue = BC.PostValidateBarcode(cBar)
                ' A bar counts as success if either decoding or post-validation succeeds, and one
                ' success makes the whole pass True.
                If lBarFunction = True Or lBarContinue = True Then lBarProcessT = True
                ' Returning here still runs the Finally block, so Progress reaches 100 after an
                ' abort.
                If mAbort = True Then Return False
                mProgress += lProgressModulo
                I += 1
            End While

            ' Builds BC.Text from the processed bars. Text and ToString decrypt that value later.
            BC.SetText()

            ' Without feature 1 and without either Chez flag, the text becomes DemoMessage and
            ' DemoResults receives BC's demo bitmap.
            If ActivateFeature(1) = False And mChez = False And _
                   mChez2 = False Then
                mDemoImage = BC.GetDemoBitmap
                mText = DemoMessage
            End If

            Return lBarProcessT

        Catch ex As Exception
            ' Same policy as Processor: a synchronous run throws, a worker run records the error,
            ' an aborted run does nothing, and the pass returns False.
            If mAbort = False And mThreadProcessing = False Then
                Throw New OCR_Exception("OCR_ProcessBarcode" & "-" & ex.Message)
            Else
                If mAbort = False Then
                    mThreadError = True
                    mThreadErrorMessage = "OCR_ProcessBarcodeThread" & "-" & ex.Message
                End If
            End If
            Return False
        Finally
            mProgress = 100
        End Try

    End Function
    'ProcessBarcode
#End Region

#Region "Text Processing"

    Private Sub ProcessText()
        mText = ""
        Try

            ' Security verification
            If ActivationBarcode() = True Then

                If ActivationKey.Trim.Length > 0 Then

                    Dim F As Boolean = CZ.VerifyActivationKey(ProductName, RegistrationCodes, _
                                    ActivationKey)
                    If F = False Then
                        ' Clear all other properties
                        RegistrationCodes = ""
                        [AS].Verify()
                    End If
                Else
                    ' Clear all other properties
                    RegistrationCodes = ""
                    [AS].Verify()
                End If
            End If

            ' Set Training and Network File Names
            SetFiles()

            ' At least one case type must be enabled, otherwise no network would classify
            ' anything.
            If AnalyzeUpperCaseCharacters = False And AnalyzeLowerCaseCharacters = False And _
                    AnalyzeNumericCharacters = False And AnalyzeSpecialCharacters = False Then
                Throw New OCR_Exception(myStrings(45)) 'No properties are set
            End If

            If mStatistics = True Then
                SG.SetDebug = True
            Else
                SG.SetDebug = False
            End If

            SG.DebugTime(LABEL_01)

            ' SEGMENTATION
            SG.SegmentBitmap = mBitmap
            SG.Brightness = mBrightness
            ' Copies mThinCharacters into SG before segmentation, overriding any value set on SG
            ' earlier.
            SG.ThinCharacters = mThinCharacters

            'VECTORIZATION
            SG.ToVector()
            mProgress = PROGRESS_MATRIX

            ' Finds the character elements, after which the page builds sections, rows, words and
            ' columns in that order.
            SG.GetAllCharacters_Dynamic_ScanHorizontal()

            mProgress += PROGRESS_SEGMENTATION
            'Segmentation completed

            ' Preprocessing
            SG.PG.CalculateSections()
            ' In Analyze mode the run stops after the level named by Zone, before any network is
            ' loaded, and mText stays empty. For example, Zone = Row computes sections and rows
            ' but skips words and columns.
            If ProcessOptions = ProcessType.Analyze Then
                If (Zone = ZoneType.Section Or Zone = ZoneType.Page) Then Exit Sub
            End If

            SG.PG.CalculateRows()
            If ProcessOptions = ProcessType.Analyze Then
                If Zone = ZoneType.Row Then Exit Sub
            End If

            SG.PG.CalculateWords()
            If ProcessOptions = ProcessType.Analyze Then
                If Zone = ZoneType.Word Then Exit Sub
            End If

            SG.PG.CalculateColumns()
            If ProcessOptions = ProcessType.Analyze Then
                If Zone = ZoneType.Column Then Exit Sub
            End If

            'Preprocessing Completed

            'Analyze Elements.

            ' SECTIONS
            SG.PG.CalculateCounts()

            SG.DebugTime(LABEL_10)
            ' Networks and the training list are loaded after segmentation, so Analyze runs never
            ' touch those files.
            VerifyNetworks()
            'Exception List
            VerifyTraining()
            SG.DebugTime("Networks loaded")

            ''*************PreProcessing Complete ***********************
            Dim lSectionCount As Integer = 0
            Dim lRowCount As Integer = 0
            Dim lWordCount As Integer = 0
            Dim lElCount As Integer = 0
            Dim cS As Page.Section
            Dim cR As Page.SectionRow
            Dim cW As Page.Word
            For Each cS In SG.PG.SectionList
                For Each cR In cS.RowList
                    For Each cW In cR.WordList
                        ' Elements are ordered with ElementSort(3) and zones are set before
                        ' classification. ProcessElement and the word rules depend on that order.
                        cW.ElementList.Sort(New Page.ElementSort(3))
                        cW.SetZones_HalfHeight()
                        Dim cE As Page.ElementX
                        For Each cE In cW.ElementList
                            ProcessElement(cE, cW)
                            lElCount += 1
                        Next
                        ' Zone analysis gives the word the whole character set network.
                        ' SetZones_Twins runs before both Process_Zones and Process_Twins, so each
                        ' step starts from fresh twin zones.
                        If mUseZoneAnalysis = True Then
                            cW.CharacterNetwork = mCharacterSetNetwork
                            cW.SetZones_Twins()
                            cW.Process_Zones()
                            cW.SetZones_Twins()
                            cW.Process_Twins()
                        End If

                        ' Italics detection runs before Process_Rule_One, so the rule sees the
                        ' italics flag.
                        If mUseStatisticalAnalysis = True Then
                            ProcessItalics(cW)
                            cW.Process_Rule_One()
                            lWordCount += 1
                        End If
                        ' Progress is driven by the running element count over SG.PG.ColumnCount.
                        ' For example, 35 elements with ColumnCount 70 gives 25 + 35 × 70 \ 70 =
                        ' 60, and the result is capped at 100.
                        ProcessProgress(lElCount, SG.PG.ColumnCount)
                        lRowCount += 1
                        ' Abort is checked once per word. Exiting here leaves mText empty, and the
                        ' Finally block still sets Progress to 100.
                        If mAbort = True Then Exit Sub
                    Next
                Next
                mTextCount = lElCount
                lSectionCount += 1
            Next
            ' SetPrint prepares the layout for the chosen format, and ToString with the same
            ' format produces the page text.
            SG.PG.SetPrint(mFormatType) 'Vertical/Horizontal
            mText = SG.PG.ToString(mFormatType)
            SG.DebugTime(LABEL_11)
            ' Without feature 0 and without either Chez flag, the recognized text is drawn into
            ' DemoResults and mText becomes DemoMessage.
            If ActivateFeature(0) = False And mChez = False And _
                       mChez2 = False Then
                mDemoImage = BM.GetDemoBitmap(mText)
                mText = DemoMessage
            End If

        Catch ex As Exception
            ' Errors are rethrown even on the worker thread. Processor's handler then decides
            ' whether to rethrow or record them.
            If mAbort = False Then
                Throw New OCR_Exception("Make an AppointmentOCR_ProcessText" & "-" & ex.Message)
            End If
        Finally
            mProgress = 100
        End Try

    End Sub
    ' ProcessText

    Private Sub ProcessItalics(ByVal pWord As Page.Word)
        ' A word is italic only if every element that is not a special character has an
        ' upper-left-corner measure above 1. The first element at 1 or below ends the scan. A word
        ' of special characters only is not italic.
        Dim lFont As Boolean = True
        Dim lSampleCount As Integer = 0
        Dim cT As New Characteristics
        For Each cE As Page.ElementX In pWord.ElementList
            If cE.NetworkType <> CaseType.SpecialCharacters Then
                lSampleCount += 1
                cT.Matrix = SG.HashedOriginalMatrix(cE.HashTableIndex)
                cT.GetUpperLeftCorner()
                If cT.GetUpperLeftCorner <= 1 Then
                    lFont = False
                    Exit For
                End If
            End If
        Next
        If lSampleCount = 0 Then lFont = False
        pWord.Italics = lFont
        pWord.ProcessItalics()

    End Sub
    ' ProcessItalics

    Private Sub ProcessElement(ByVal cE As Page.ElementX, ByVal pW As Page.Word)
        'Given a cE, find winner
        Dim sKey As String = SG.HashedSampleMatrix(cE.HashTableIndex).ToString.Trim
        Dim lException() As Integer
        Dim lException2() As Integer
        Dim bException As Boolean = False
        Dim bException2 As Boolean = False
        ' Single-slot arrays so that the calls below always receive an array, even when no
        ' exception entry exists.
        ReDim lException(0)
        ReDim lException2(0)

        If mUseExceptionAnalysis = True Then
            ' Looks up known corrections for this exact pattern. The second list is applied to the
            ' case networks before they run, and the first list goes to cE.PreProcess after they
            ' run.
            EL.GetExceptionList(sKey, lException, lException2, bException, bException2)
            If bException2 = True Then ProcessCharacterSetException(mCharacterSetNetwork, lException2)
        End If
        ' Every case method runs. Disabled cases only mark the element to ignore that case.
        ProcessUpperCase(cE, sKey)
        ProcessLowerCase(cE, sKey)
        ProcessNumber(cE, sKey)
        ProcessSpecial(cE, sKey)
        ' Exceptions are applied before Process, so the winner is chosen after they take effect.
        If bException = True Then cE.PreProcess(lException)
        cE.Process()

        ' With attribute analysis off, only the required attribute step runs, and the
        ' diacritical-mark step is skipped.
        If mUseAttributeAnalysis = True Then
            'Attributes
            AB.Process_DiacriticalMarks(cE, Language)
            AB.Process_Attributes(cE, pW, Language)
        Else
            AB.Process_Attributes_Required(cE)

        End If

        ' Ties between case winners are settled by the whole-set network. ProcessExceptions then
        ' clears exceptions set for this element, so they do not carry over to the next element.
        ProcessCharacterSet(cE)
        ProcessExceptions()
    End Sub

    Private Sub ProcessUpperCase(ByVal cE As Page.ElementX, ByVal pSampleMatrix As String)
        ' Feeds the pattern to the upper case network, reads its best code, and looks that code up
        ' in the whole-set map so all cases share one item type.
        If mUpperCaseAnalyze = True Then
            mUpperCaseCharacterNetwork.NN.InputOneBitPatternToNetwork(pSampleMatrix)
            mUpperCaseCharacterNetwork.NN.ForwardPropagateInputPattern()
            cE.UpperCodeTarget = mUpperCaseCharacterNetwork.GetTargetValue(cE.UpperCodeResult)
            cE.UpperCodeValue = mUpperCaseCharacterNetwork.ToCode() 'Set code value
            cE.UpperItem = mCharacterSetNetwork.GetMapItem(cE.UpperCodeValue)

            'Reset UpperCode second value for later resetting from Character Set network
            cE.UpperCodeResult2 = cE.UpperCodeResult
        Else 'Set to ignore
            ' Ignored cases are skipped by ProcessCharacterSet and by the element's own winner
            ' logic.
            cE.UpperIgnore = True
        End If
    End Sub
    ' ProcessUpperCase

    Private Sub ProcessLowerCase(ByVal cE As Page.ElementX, ByVal pSampleMatrix As String)
        ' Same steps as the upper case method, using the lower case network and fields.
        If mLowerCaseAnalyze = True Then
            mLowerCaseCharacterNetwork.NN.InputOneBitPatternToNetwork(pSampleMatrix)
            mLowerCaseCharacterNetwork.NN.ForwardPropagateInputPattern()
            cE.LowerCodeTarget = mLowerCaseCharacterNetwork.GetTargetValue(cE.LowerCodeResult)
            cE.LowerCodeValue = mLowerCaseCharacterNetwork.ToCode() 'Set code value
            cE.LowerItem = mCharacterSetNetwork.GetMapItem(cE.LowerCodeValue)

            'Reset LowerCode second value for later resetting from Character Set network
            cE.LowerCodeResult2 = cE.LowerCodeResult
        Else 'Set to ignore
            cE.LowerIgnore = True
        End If
    End Sub
    ' ProcessLowerCase

    Private Sub ProcessNumber(ByVal cE As Page.ElementX, ByVal pSampleMatrix As String)
        ' Same steps as the upper case method, using the numeric network and fields.
        If mNumericAnalyze = True Then
            mNumericCharacterNetwork.NN.InputOneBitPatternToNetwork(pSampleMatrix)
            mNumericCharacterNetwork.NN.ForwardPropagateInputPattern()
            cE.NumericCodeTarget = mNumericCharacterNetwork.GetTargetValue(cE.NumericCodeResult)
            cE.NumericCodeValue = mNumericCharacterNetwork.ToCode() 'Set code value
            cE.NumericItem = mCharacterSetNetwork.GetMapItem(cE.NumericCodeValue)
            cE.NumericCodeResult2 = cE.NumericCodeResult
        Else 'Set to ignore
            cE.NumericIgnore = True
        End If
    End Sub
    ' ProcessNumber

    Private Sub ProcessSpecial(ByVal cE As Page.ElementX, ByVal pSampleMatrix As String)
        ' Same steps as the upper case method, using the special character network and fields.
        If mSpecialCharacterAnalyze = True Then
            mSpecialCharacterNetwork.NN.InputOneBitPatternToNetwork(pSampleMatrix)
            mSpecialCharacterNetwork.NN.ForwardPropagateInputPattern()
            cE.SpecialCodeTarget = mSpecialCharacterNetwork.GetTargetValue(cE.SpecialCodeResult)
            cE.SpecialCodeValue = mSpecialCharacterNetwork.ToCode() 'Set code value
            cE.SpecialItem = mCharacterSetNetwork.GetMapItem(cE.SpecialCodeValue)
            cE.SpecialCodeResult2 = cE.SpecialCodeResult
        Else 'Set to ignore
            cE.SpecialIgnore = True
        End If
    End Sub
    ' ProcessSpecial

    Private Sub ProcessCharacterSet(ByVal cE As Page.ElementX)
        ' Only runs when more than one case produced a winner. A single winner is already final.
        If cE.WinnerCount() <= 1 Then Exit Sub 'One winner
        Dim sKey As String = SG.HashedSampleMatrix(cE.HashTableIndex).ToString.Trim
        'Count the winners
        Dim lTotalWinners As Integer = 0
        If cE.UpperIgnore = False And cE.UpperCodeResult2 > 0 Then lTotalWinners += 1
        If cE.LowerIgnore = False And cE.LowerCodeResult2 > 0 Then lTotalWinners += 1
        If cE.SpecialIgnore = False And cE.SpecialCodeResult2 > 0 Then lTotalWinners += 1
        If cE.NumericIgnore = False And cE.NumericCodeResult2 > 0 Then lTotalWinners += 1
        ' Runs the whole-set network once. Each case candidate that still has a positive score
        ' then gets that network's score for its own code, so all candidates are compared on one
        ' scale before cE.Process chooses again.
        mCharacterSetNetwork.NN.InputOneBitPatternToNetwork(sKey)
        mCharacterSetNetwork.NN.ForwardPropagateInputPattern()
        If cE.UpperIgnore = False And cE.UpperCodeResult2 > 0 Then _
            cE.UpperCodeResult2 = mCharacterSetNetwork.GetResultFromCode(cE.UpperCodeValue)
        If cE.LowerIgnore = False And cE.LowerCodeResult2 > 0 Then _
            cE.LowerCodeResult2 = mCharacterSetNetwork.GetResultFromCode(cE.LowerCodeValue)
        If cE.SpecialIgnore = False And cE.SpecialCodeResult2 > 0 Then _
            cE.SpecialCodeResult2 = mCharacterSetNetwork.GetResultFromCode(cE.SpecialCodeValue)
        If cE.NumericIgnore = False And cE.NumericCodeResult2 > 0 Then _
            cE.NumericCodeResult2 = mCharacterSetNetwork.GetResultFromCode(cE.NumericCodeValue)
        cE.Process()
    End Sub
    ' ProcessCharacterSet

    Private Sub ProcessCharacterSetException(ByVal pEngine As Engine, ByVal pArray() As Integer)
        Dim lKey As Integer = 0
        Dim q As Integer
        Dim cMapItem As MapItem

        ' Zero entries, including the default slot from ReDim, are skipped. Each remaining code
        ' goes to the network matching its map item's type, but only when that case type is
        ' enabled and its network is loaded.
        For q = 0 To pArray.Length - 1
            If pArray(q) > 0 Then
                lKey = pArray(q)
                cMapItem = pEngine.GetMapItem(lKey)
                If mUpperCaseAnalyze = True Then
                    If cMapItem.NetworkType = CaseType.UpperCase Then _
                        mUpperCaseCharacterNetwork.SetException(lKey)
                End If
                If mLowerCaseAnalyze = True Then
                    If cMapItem.NetworkType = CaseType.LowerCase Then _
                        mLowerCaseCharacterNetwork.SetException(lKey)
                End If
                If mNumericAnalyze = True Then
                    If cMapItem.NetworkType = CaseType.Numeric Then _
                        mNumericCharacterNetwork.SetException(lKey)
                End If
                If mSpecialCharacterAnalyze = True Then
                    If cMapItem.NetworkType = CaseType.SpecialCharacters Then _
                        mSpecialCharacterNetwork.SetException(lKey)
                End If

            End If
        Next

    End Sub
    ' ProcessCharacterSetException

    Private Sub ProcessExceptions()
        ' Removes the exceptions that ProcessCharacterSetException set for the current element.
        ' Only networks whose ExceptionFlag is set are cleared.
        If mUseExceptionAnalysis = False Then Exit Sub
        If mUpperCaseAnalyze = True Then
            If mUpperCaseCharacterNetwork.ExceptionFlag = True Then
                mUpperCaseCharacterNetwork.ClearExceptions()
            End If
        End If
        If mLowerCaseAnalyze = True Then
            If mLowerCaseCharacterNetwork.ExceptionFlag = True Then
                mLowerCaseCharacterNetwork.ClearExceptions()
            End If
        End If
        If mNumericAnalyze = True Then
            If mNumericCharacterNetwork.ExceptionFlag = True Then
                mNumericCharacterNetwork.ClearExceptions()
            End If
        End If
        If mSpecialCharacterAnalyze = True Then
            If mSpecialCharacterNetwork.ExceptionFlag = True Then
                mSpecialCharacterNetwork.ClearExceptions()
            End If
        End If
    End Sub

    ' ProcessExceptions
    Private Function ProcessCaseResult(ByVal pCaseType As CaseType, ByVal cE As Page.ElementX, _
                        ByVal pEngine As Engine) As Boolean

        ' Scans the map for items of the given case and keeps the index with the highest score.
        ' The strict comparison keeps the first of equal scores: scores 0.2, 0.7, 0.7 pick the
        ' first 0.7. If no score is positive, index 0 is used.
        Dim bFunction As Boolean = True
        Dim iI As Integer = 0
        Dim M As MapItem
        Dim iLen As Integer = pEngine.MP.MapItems.Length
        'Loops though each item for the network/pattern and determines the highest item.
        Dim dGreatest As Double = 0
        Dim dCurrent As Double = 0
        Dim iGreatest As Integer = 0

        For iI = 0 To iLen - 1
            M = pEngine.MP.MapItems(iI)
            If M.NetworkType = pCaseType Then
                dCurrent = pEngine.GetResultFromIndex(iI)
                If dGreatest < dCurrent Then
                    dGreatest = dCurrent
                    iGreatest = iI
                End If
            End If
        Next

        ' The target receives the map index, while the value receives the item's code.
        If pCaseType = CaseType.UpperCase Then
            cE.UpperCodeTarget = iGreatest 'Returns an index number not value. Key value for character set
            M = pEngine.MP.MapItems(iGreatest)
            cE.UpperCodeValue = M.CodeValue
            cE.UpperCodeResult2 = dGreatest
            cE.UpperItem = M
        ElseIf pCaseType = CaseType.LowerCase Then
            cE.LowerCodeTarget = iGreatest 'Returns an index number not value. Key value for character set
            M = pEngine.MP.MapItems(iGreatest)
            cE.LowerCodeValue = M.CodeValue
            cE.LowerCodeResult2 = dGreatest
            cE.LowerItem = M
        ElseIf pCaseType = CaseType.Numeric Then
            cE.NumericCodeTarget = iGreatest 'Returns an index number not value. Key value for character set
            M = pEngine.MP.MapItems(iGreatest)
            cE.NumericCodeValue = M.CodeValue
            cE.NumericCodeResult2 = dGreatest
            cE.NumericItem = M
        ElseIf pCaseType = CaseType.SpecialCharacters Then
            cE.SpecialCodeTarget = iGreatest 'Returns an index number not value. Key value for character set
            M = pEngine.MP.MapItems(iGreatest)
            cE.SpecialCodeValue = M.CodeValue
            cE.SpecialCodeResult2 = dGreatest
            cE.SpecialItem = M
        End If

        Return bFunction

    End Function
    ' ProcessCaseResult

    Private Sub InitializeMemory()

        ' Called when DefaultFolder or Language changes. Paths are rebuilt and every engine is
        ' disposed and set to Nothing, so the next VerifyNetworks call loads from the new files.
        ' Failures here are ignored.
        Try
            SetFiles()
            If Not mUpperCaseCharacterNetwork Is Nothing Then
                mUpperCaseCharacterNetwork.Dispose()
                mUpperCaseCharacterNetwork = Nothing
            End If
            If Not mLowerCaseCharacterNetwork Is Nothing Then
                mLowerCaseCharacterNetwork.Dispose()
                mLowerCaseCharacterNetwork = Nothing
            End If
            If Not mNumericCharacterNetwork Is Nothing Then
                mNumericCharacterNetwork.Dispose()
                mNumericCharacterNetwork = Nothing
            End If
            If Not mSpecialCharacterNetwork Is Nothing Then
                mSpecialCharacterNetwork.Dispose()
                mSpecialCharacterNetwork = Nothing
            End If
            If Not mCharacterSetNetwork Is Nothing Then
                mCharacterSetNetwork.Dispose()
                mCharacterSetNetwork = Nothing
            End If
        Catch

        End Try
    End Sub
    ' InitializeMemory

    Private Function ActivationBarcode() As Boolean
        Dim bFunction As Boolean = False

        ' The key equal to SOLVER_KEY always gives False. Any other key gives True only while a
        ' debugger is attached.
        If ActivationKey.Trim = SOLVER_KEY Then Return False ' No Demo
        If Debugger.IsAttached = True Then bFunction = True

        Return bFunction

    End Function
    'ActivationBarcode

    Private Function ActivateFeature(ByVal pProductID As Integer) As Boolean
        ' Determines functions available on a specific key.
        Dim lCodeID As Boolean = [AS].QuickVerify

        ' Feature 0 needs ProductID 0 or 2, feature 1 needs ProductID 1 or 2, and feature 2
        ' accepts any ProductID. In every accepted case the result is QuickVerify. For example,
        ' ProductID 1 asking for feature 0 gets False even when QuickVerify passes.
        If pProductID = 0 Then
            If [AS].ProductID = 0 Or _
            [AS].ProductID = 2 Then
                Return lCodeID
            End If
        End If

        If pProductID = 1 Then
            If [AS].ProductID = 1 Or _
            [AS].ProductID = 2 Then
                Return lCodeID
            End If
        End If

        If pProductID = 2 Then
            Return lCodeID
        End If

        Return False

    End Function
    ' ActivateFeature

    Private Sub ProcessProgress(ByVal pRowCount As Integer, ByVal pRowMax As Integer)
        ' Maps the element count onto the 25 to 95 band that follows segmentation.
        mProgress = 25 + Convert.ToInt32(((pRowCount * PROGRESS_REMAINDER) _
                \ pRowMax))
        If mProgress > 100 Then mProgress = 100
    End Sub
    ' ProcessProgress

    Private Function SetPathFile(ByVal pLanguage As String, ByVal pFileName As String, ByVal pExtension As String) As String
        Dim cPathFile As String = pLanguage & "_" & pFileName & "." & pExtension
        ' A blank folder leaves a bare file name. Otherwise the trimmed folder is stored back, and
        ' a backslash is added only when it is missing, so "Data" and "Data\" give the same path.
        If mDefaultFolder.Trim.Length = 0 Then Return cPathFile
        mDefaultFolder = mDefaultFolder.Trim
        If mDefaultFolder.EndsWith("\") = True Then
            cPathFile = mDefaultFolder & cPathFile
        Else
            cPathFile = mDefaultFolder & "\" & cPathFile
        End If
        Return cPathFile
    End Function
    ' SetPathFile

#End Region

#Region "*** Properties ***"

    <System.ComponentModel.Category(" OCR"), _
     System.ComponentModel.Description("Process Text or Barcodes"), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property OCRType() As OCRType
        Get
            ' Selects the text path or the barcode path in Processor, Text, ToString, DemoMessage
            ' and the list view methods.
            Return mOCRType
        End Get
        Set(ByVal Value As OCRType)
            mOCRType = Value
        End Set
    End Property
    ' OCRType

    <System.ComponentModel.Category(" OCR"), _
    System.ComponentModel.DefaultValue(True), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), _
                                    GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Path containing OCR Files")> _
    Public Property DefaultFolder() As String
        Get
            Return mDefaultFolder
        End Get
        Set(ByVal Value As String)
            ' Every assignment, even the same value, disposes the loaded networks.
            mDefaultFolder = Value
            InitializeMemory()
        End Set
    End Property
    ' DefaultFolder

    <System.ComponentModel.DefaultValue(ProcessType.Process), _
    System.ComponentModel.Category(" OCR"), _
    System.ComponentModel.Description("Process Options"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), _
                                    GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ProcessOptions() As ProcessType
        Get
            Return mProcessType
        End Get
        Set(ByVal Value As ProcessType)
            ' Analyze makes ProcessText stop after the zone level chosen by Zone.
            mProcessType = Value
        End Set
    End Property
    ' ProcessType

    <System.ComponentModel.DefaultValue(ZoneType.Column), _
    System.ComponentModel.Category(" OCR"), _
    System.ComponentModel.Description("Zone Selection"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), _
                                    GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Zone() As ZoneType
        Get
            Return mZoneType
        End Get
        Set(ByVal Value As ZoneType)
            ' Only read when ProcessOptions is Analyze.
            mZoneType = Value
        End Set
    End Property
    ' Zone

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Barcode"), _
    System.ComponentModel.Browsable(True)> _
    Public Property BarcodeType() As BarcodeTypes
        Get
            Return mBarcodeType
        End Get
        Set(ByVal Value As BarcodeTypes)
            mBarcodeType = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Include a Checksum value in the barcode"), _
    System.ComponentModel.Browsable(True)> _
    Public Property CalculateChecksum() As Boolean
        Get
            ' Stored directly on BC, so no local field backs it.
            Return BC.Checksum
        End Get
        Set(ByVal Value As Boolean)
            BC.Checksum = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Determine whether to display the checksum value in the result"), _
    System.ComponentModel.Browsable(True)> _
    Public Property DisplayChecksum() As Boolean
        Get
            Return BC.DisplayChecksum
        End Get
        Set(ByVal Value As Boolean)
            BC.DisplayChecksum = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Start and Stop codes are required or optional."), _
    System.ComponentModel.Browsable(True)> _
   Public Property StartStopCodesRequired() As Boolean
        Get
            Return BC.StartStopCodesRequired
        End Get
        Set(ByVal Value As Boolean)
            BC.StartStopCodesRequired = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Determine whether to display the start and stop values in the result"), _
    System.ComponentModel.Browsable(True)> _
    Public Property StartStopCodesDisplay() As Boolean
        Get
            Return BC.StartStopCodesDisplay
        End Get
        Set(ByVal Value As Boolean)
            BC.StartStopCodesDisplay = Value
        End Set
    End Property
    ' Start Stop Codes/Display

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Determine whether to display the start and stop values in the result"), _
    System.ComponentModel.Browsable(False)> _
    Public Property StartStopCodesCharacter() As String
        Get
            Return BC.StartStopCodesCharacter
        End Get
        Set(ByVal Value As String)
            BC.StartStopCodesCharacter = Value
        End Set
    End Property
    ' StartCharacter/StopCharacter

    <System.ComponentModel.Category("Barcode"), _
        System.ComponentModel.Description("Toggle Error Correction."), _
        System.ComponentModel.Browsable(True)> _
    Public Property ErrorCorrection() As ErrorCorrectionTypes
        Get
            Return mErrorCorrection
        End Get
        Set(ByVal Value As ErrorCorrectionTypes)
            ' Switching from None to IterateBrightness loads the correction defaults, and
            ' switching back restores the default brightness with zero margin and increments, so
            ' Processor runs one pass. Setting the same value again leaves the brightness values
            ' as they are.
            If Value = ErrorCorrectionTypes.IterateBrightness Then
                If mErrorCorrection = ErrorCorrectionTypes.None Then
                    Brightness = mBrightnessCorrectionDefault
                    BrightnessMargin = mBrightnessCorrectionMarginDefault
                    BrightnessMarginIncrements = mBrightnessCorrectionMarginIncrementsDefault
                End If
            ElseIf Value = ErrorCorrectionTypes.None Then
                If mErrorCorrection = ErrorCorrectionTypes.IterateBrightness Then
                    Brightness = mBrightnessDefault
                    BrightnessMargin = 0
                    BrightnessMarginIncrements = 0
                End If
            End If
            mErrorCorrection = Value
            BC.ErrorCorrection = Value
        End Set
    End Property
    'CorrectError


    ' Brightness Filters
    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Brightness filter. Values are 1 to 9, 1 being the darkest and 9 the lightest. Used for grayscale and color images. If an image is too light use higher numbers to also include the lighter pixels. If an image is too dark, then use lower numbers to exclude extraneous pixels."), _
    System.ComponentModel.Browsable(False)> _
    Public Property BrightnessMargin() As Double
        Get
            ' Returns the user-scale value, not the value divided by 10.
            Return GL.ConvertToDouble(mBrightnessMargin_Format)
        End Get
        Set(ByVal Value As Double)
            ' Clamped to 0 to 9.9. The internal value is a tenth: 2 is stored as 0.2.
            If Value >= 10 Then
                Value = GL.ConvertToDouble(9.9)
            ElseIf Value < 0 Then
                Value = GL.ConvertToDouble(0.0)
            End If
            mBrightnessMargin_Format = Value
            mBrightnessMargin = GL.ConvertToDouble(Value / 10)
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Brightness filter. Values are 1 to 9, 1 being the darkest and 9 the lightest. Used for grayscale and color images. If an image is too light use higher numbers to also include the lighter pixels. If an image is too dark, then use lower numbers to exclude extraneous pixels."), _
    System.ComponentModel.Browsable(False)> _
    Public Property BrightnessMarginIncrements() As Double
        Get
            Return GL.ConvertToDouble(mBrightnessMarginIncrements_Format)
        End Get
        Set(ByVal Value As Double)
            ' Same clamping and scaling as BrightnessMargin. Processor's sweep steps by the
            ' user-scale value.
            If Value >= 10 Then
                Value = GL.ConvertToDouble(9.9)
            ElseIf Value < 0 Then
                Value = 0
            End If
            mBrightnessMarginIncrements_Format = Value
            mBrightnessMarginIncrements = GL.ConvertToDouble(Value / 10)
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Maximum width of a bar in a barcode"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MaximumBarWidth() As Integer
        Get
            ' Bar size limits live on SG, where segmentation reads them.
            Return SG.MaximumBarWidth
        End Get
        Set(ByVal Value As Integer)
            SG.MaximumBarWidth = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Maximum height of a bar in a barcode"), _
    System.ComponentModel.Browsable(True)> _
        Public Property MaximumBarHeight() As Integer
        Get
            Return SG.MaximumBarHeight
        End Get
        Set(ByVal Value As Integer)
            SG.MaximumBarHeight = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Minimum width of a bar in a barcode"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MinimumBarWidth() As Integer
        Get
            Return SG.MinimumBarWidth
        End Get
        Set(ByVal Value As Integer)
            SG.MinimumBarWidth = Value
        End Set
    End Property

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Minimum height of a bar in a barcode"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MinimumBarHeight() As Integer
        Get
            Return SG.MinimumBarHeight
        End Get
        Set(ByVal Value As Integer)
            SG.MinimumBarHeight = Value
        End Set
    End Property
    'MaximumBarWidth/MaximumBarHeight/
    'MinimumBarWidth/MinimumBarHeight


    <System.ComponentModel.Category("Barcode"), _
        System.ComponentModel.Description("Display characters that were processed but in error"), _
        System.ComponentModel.Browsable(True)> _
    Public Property DisplayErrors() As Boolean
        Get
            Return mDisplayErrors
        End Get
        Set(ByVal Value As Boolean)
            mDisplayErrors = Value
            ' Kept here and also pushed to BC, which builds the barcode text.
            BC.DisplayErrors = Value
        End Set
    End Property
    ' DisplayErrors

    <System.ComponentModel.Category("Barcode"), _
    System.ComponentModel.Description("Specify a character to denote as an error in the results."), _
    System.ComponentModel.Browsable(True)> _
    Public Property ErrorCharacter() As Char
        Get
            Return mErrorCharacter
        End Get
        Set(ByVal Value As Char)
            ' A Chr(0) value is replaced by "?".
            If Char.Parse(Value.ToString) = Nothing Then Value = "?"c
            mErrorCharacter = Value
            BC.ErrorCharacter = Value
        End Set
    End Property
    ' ErrorCharacter


    Public Sub SetPictureBox(ByVal pPictureBox As System.Windows.Forms.PictureBox)
        'Get a PictureBox control binded to OCR component.
        Try
            ' Before a new Picture wraps the new control, the old Picture's mouse handlers are
            ' detached from its control. A null argument throws, and the Catch rewraps that
            ' exception.
            If Not (pPictureBox Is Nothing) Then
                If mPictureBox Is Nothing = False Then
                    If mPictureBox.PictureBox Is Nothing = False Then
                        ' Remove event bindings from previous bmp objects.
                        RemoveHandler mPictureBox.PictureBox.MouseDown, AddressOf PictureBox.MouseDown
                        RemoveHandler mPictureBox.PictureBox.MouseMove, AddressOf PictureBox.MouseMove
                        RemoveHandler mPictureBox.PictureBox.MouseUp, AddressOf PictureBox.MouseUp
                    End If
                End If
                mPictureBox = New Picture(DateTime.Now.Day * DateTime.Now.Month, pPictureBox) ' New Picture Object
            Else
                Throw New System.Exception(myStrings(71))  'Picturebox object is empty
            End If
        Catch ex As Exception
            Throw New System.Exception(myStrings(72) & "-" & ex.Message) 'SetPictureBox error
        End Try
    End Sub
    ' SetPictureBox

    Public Sub LoadPictureBox(ByVal pBitmap As Bitmap)
        'Load memory and PictureBox with image
        PictureBox.LoadPictureBox(pBitmap)
        ' The loaded original image becomes BitmapImage, so it is the image processed next.
        ' SetPictureBox must have been called first.
        BitmapImage = PictureBox.ImageOriginal
    End Sub
    ' LoadPictureBox

    Public Sub LoadPictureBox(ByVal pFileName As String)
        'Load memory and PictureBox with image
        PictureBox.LoadPictureBox(pFileName)
        BitmapImage = PictureBox.ImageOriginal
    End Sub
    ' LoadPictureBox

    <System.ComponentModel.Browsable(False)> _
    Public Property BitmapImage() As Bitmap
        Get
            Return mBitmap
        End Get
        Set(ByVal Value As Bitmap)
            ' BM is told about the new bitmap only when it is not Nothing.
            If Not (mBitmap Is Nothing) Then
                mBitmap = Nothing
            End If
            mBitmap = Value
            If Not (mBitmap Is Nothing) Then
                BM.SetBitmap(mBitmap)
            End If
        End Set
    End Property
    '     BitmapImage Property

    <System.ComponentModel.Browsable(False)> _
    Public Property BitmapImageFile() As String
        Get
            Return mBitmapImageFile
        End Get
        Set(ByVal Value As String)
            ' Used by perform mode(Outside caller )
            If Value.Trim.Length > 0 Then
                mBitmapImageFile = Value
                mBitmap = BM.SetBitmapFile(mBitmapImageFile)
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.Description("Integrate a PictureBox control to the OCR Component. This provides " & _
     "crop and copy image functionality based on user mouse lasso selection."), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced), _
    System.ComponentModel.Category("Image")> _
    Public ReadOnly Property PictureBox() As Picture
        'PictureBox buffer object.
        Get
            Return mPictureBox
        End Get
    End Property
    'MainBitmap.

    ' Cross-over Filters
    <System.ComponentModel.Browsable(False)> _
    Public Property ThinCharacters() As Boolean
        Get
            ' Reads and writes SG directly. ProcessText copies mThinCharacters onto SG at the
            ' start of each text run.
            Return SG.ThinCharacters
        End Get
        Set(ByVal Value As Boolean)
            SG.ThinCharacters = Value
        End Set
    End Property
    ' ThinCharacters

    <System.ComponentModel.Browsable(False)> _
    Public Property SectionHorizontalSpace() As Double
        Get
            Return SG.SectionHorizontalSpace
        End Get
        Set(ByVal Value As Double)
            SG.SectionHorizontalSpace = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property SectionVerticalSpace() As Double
        Get
            Return SG.SectionVerticalSpace
        End Get
        Set(ByVal Value As Double)
            SG.SectionVerticalSpace = Value
        End Set
    End Property

    <System.ComponentModel.Category("Filters"), _
    System.ComponentModel.Description("Color contrast for the Fonts"), _
    System.ComponentModel.Browsable(True)> _
    Public Property FontColorContrast() As Integer
        Get
            Return mColorContrast
        End Get
        Set(ByVal Value As Integer)
            ' Stored locally for the getter and pushed to SG for segmentation.
            mColorContrast = Value
            SG.ColorContrast = Value
        End Set
    End Property
    ' FontColorContrast

    <System.ComponentModel.Category("Filters"), _
    System.ComponentModel.Description("Font Color"), _
    System.ComponentModel.Browsable(True)> _
    Public Property FontColor() As Color
        Get
            Return mFontColor
        End Get
        Set(ByVal Value As Color)
            mFontColor = Value
            SG.FontColor = Value
        End Set
    End Property
    ' FontColor

    <System.ComponentModel.Description("Brightness filter. Values are 1 to 9, 1 being the darkest and 9 the lightest. Used for grayscale and color images. If an image is too light use higher numbers to also include the lighter pixels. If an image is too dark, then use lower numbers to exclude extraneous pixels."), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Filters")> _
    Public Property Brightness() As Double
        Get
            Return GL.ConvertToDouble(mBrightness_Format)
        End Get
        Set(ByVal Value As Double)
            ' Clamped to 1 to 9.9. For example, 5 stores 5 for the getter and 0.5 in mBrightness
            ' and SG.Brightness.
            If Value >= 10 Then
                Value = GL.ConvertToDouble(9.9)
            ElseIf Value < 1 Then
                Value = GL.ConvertToDouble(1.0)
            End If
            mBrightness_Format = Value
            mBrightness = GL.ConvertToDouble(Value / 10)
            SG.Brightness = GL.ConvertToDouble(Value / 10)
        End Set
    End Property

    <System.ComponentModel.Category("Filters"), _
    System.ComponentModel.Description("Maximum number of characters to be processed on a page"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MaximumCharacters() As Integer
        Get
            Return SG.MaximumCharacters
        End Get
        Set(ByVal Value As Integer)
            SG.MaximumCharacters = Value
        End Set
    End Property

    <System.ComponentModel.Category("Filters"), _
    System.ComponentModel.Description("Minimum pixel width of horizontal lines. Eliminates " & _
    "horizontal lines less than or equal to the FileHorizonal value in width."), _
    System.ComponentModel.Browsable(False)> _
   Public Property RemoveHorizontal() As Integer
        Get
            Return SG.RemoveHorizontal
        End Get
        Set(ByVal Value As Integer)
            SG.RemoveHorizontal = Value
        End Set
    End Property

    <System.ComponentModel.Category("Filters"), _
    System.ComponentModel.Description("Minimum pixel height of vertical lines. Eliminates " & _
    "vertical lines less than or equal to the FileVertical value in height."), _
    System.ComponentModel.Browsable(False)> _
    Public Property RemoveVertical() As Integer
        Get
            Return SG.RemoveVertical
        End Get
        Set(ByVal Value As Integer)
            SG.RemoveVertical = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Progress() As Integer
        Get
            ' Reaches 100 at the end of every run, including aborted and failed ones.
            Return mProgress
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property Abort() As Boolean
        Get
            Return mAbort
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike Process_Abort, this sets only the local flag and leaves SG.Abort and BC.Abort
            ' unchanged.
            mAbort = Value
        End Set
    End Property
    ' Abort

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ThreadError() As Boolean
        Get
            Return mThreadError
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ThreadErrorMessage() As String
        Get
            Return mThreadErrorMessage
        End Get
    End Property

    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Description("Copyright"), _
    System.ComponentModel.Category("License"), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property Copyright() As String
        Get
            Return "http://www.ocrvendor.example"
        End Get
    End Property

    <System.ComponentModel.Category("License"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.Description("Version"), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property Version() As String
        Get
            ' Version of the executing assembly, which is the assembly containing this class.
            Dim pAssembly As System.Reflection.Assembly = _
          System.Reflection.Assembly.GetExecutingAssembly()
            Dim pResult As String = pAssembly.GetName.Version.ToString
            Return pResult
        End Get
    End Property

    ''' <summary>
    ''' Same rules as Text. Barcode text is stored encrypted in BC and decrypted here.
    ''' </summary>
    Public Overrides Function ToString() As String
        If OCRType = OCRType.Text Then
            If ActivateFeature(0) = True Or mChez = True Or _
                mChez2 = True Then
                Return mText
            Else
                Return DemoMessage
            End If
        Else
            If ActivateFeature(1) = True Or mChez = True Or _
                mChez2 = True Then
                Return [AS].Decrypt(BC.Text)
            Else
                Return DemoMessage
            End If
        End If
    End Function
    ' ToString

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Text() As String
        Get
            ' Text mode needs feature 0 and barcode mode needs feature 1, unless Chez or Chez2 has
            ' set its flag. Otherwise the demo message is returned.
            If OCRType = OCRType.Text Then
                If ActivateFeature(0) = True Or mChez = True Or _
                mChez2 = True Then
                    Return mText
                Else
                    Return DemoMessage
                End If
            Else
                If ActivateFeature(1) = True Or mChez = True Or _
                mChez2 = True Then
                    Return [AS].Decrypt(BC.Text)
                Else
                    Return DemoMessage
                End If
            End If
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Count() As Integer
        Get
            ' Element total from the last text run.
            Return mTextCount
        End Get
    End Property
    'Count

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property DemoMessage() As String
        Get
            Dim cMessage As String
            ' The message depends only on OCRType.
            If OCRType = OCRType.Text Then
                cMessage = myStrings(58)
            Else
                cMessage = myStrings(62)
            End If
            Return cMessage
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property DemoResults() As Bitmap
        Get
            ' Set only when a run takes the demo path. Otherwise it keeps the previous value or
            ' Nothing.
            Return mDemoImage
        End Get
    End Property

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Language to Process"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property Language() As LanguageType
        Get
            Return mLanguage
        End Get
        Set(ByVal Value As LanguageType)
            ' Only a real change reloads. Setting the same language keeps the loaded networks.
            If Value <> mLanguage Then
                mLanguage = Value
                InitializeMemory()
            End If
        End Set
    End Property
    'Language

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Process text in columns or horizonally"), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property OutputFormat() As FormatType
        Get
            Return mFormatType
        End Get
        Set(ByVal Value As FormatType)
            ' Passed to SetPrint and ToString at the end of a text run.
            mFormatType = Value
        End Set
    End Property
    'Format

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Maximum number of pixels to include in processing. " & _
    "All characters that contain pixels greater than the FilterMaximum value will be ignored. " & _
    "Elimates large letters, graphics, lines, logo's, from being processed"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MaximumSize() As Integer
        Get
            ' Character size limits live on SG, where segmentation reads them.
            Return SG.MaximumSize
        End Get
        Set(ByVal Value As Integer)
            SG.MaximumSize = Value
        End Set
    End Property

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Minimum size of a character"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MinimumSize() As Integer
        Get
            Return SG.MinimumSize
        End Get
        Set(ByVal Value As Integer)
            SG.MinimumSize = Value
        End Set
    End Property

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Maximum width of a character"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MaximumWidth() As Integer
        Get
            Return SG.MaximumWidth
        End Get
        Set(ByVal Value As Integer)
            SG.MaximumWidth = Value
        End Set
    End Property

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Minimum width of a character"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MinimumWidth() As Integer
        Get
            Return SG.MinimumWidth
        End Get
        Set(ByVal Value As Integer)
            SG.MinimumWidth = Value
        End Set
    End Property

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Maximum height of a character"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MaximumHeight() As Integer
        Get
            Return SG.MaximumHeight
        End Get
        Set(ByVal Value As Integer)
            SG.MaximumHeight = Value
        End Set
    End Property

    <System.ComponentModel.Category(" Text"), _
    System.ComponentModel.Description("Minimum height of a character"), _
    System.ComponentModel.Browsable(True)> _
    Public Property MinimumHeight() As Integer
        Get
            Return SG.MinimumHeight
        End Get
        Set(ByVal Value As Integer)
            SG.MinimumHeight = Value
        End Set
    End Property

    <System.ComponentModel.Category("CharacterSets"), _
    System.ComponentModel.Description("Analyze Upper Case Characters."), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property AnalyzeUpperCaseCharacters() As Boolean
        Get
            Return mUpperCaseAnalyze
        End Get
        Set(ByVal Value As Boolean)
            ' Changing a flag does not unload anything. VerifyNetworks loads a missing network on
            ' the next run.
            mUpperCaseAnalyze = Value
        End Set
    End Property
    'AnalyzeUpperCaseCharacter

    <System.ComponentModel.Category("CharacterSets"), _
    System.ComponentModel.Description("Analyze Lower Case Characters."), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue("yes")> _
    Public Property AnalyzeLowerCaseCharacters() As Boolean
        Get
            Return mLowerCaseAnalyze
        End Get
        Set(ByVal Value As Boolean)
            mLowerCaseAnalyze = Value
        End Set
    End Property
    'AnalyzeLowerCaseCharacter

    <System.ComponentModel.Category("CharacterSets"), _
    System.ComponentModel.Description("Analyze Numeric Characters."), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue("yes")> _
    Public Property AnalyzeNumericCharacters() As Boolean
        Get
            Return mNumericAnalyze
        End Get
        Set(ByVal Value As Boolean)
            mNumericAnalyze = Value
        End Set
    End Property
    'AnalyzeNumericCharacter

    <System.ComponentModel.Category("CharacterSets"), _
    System.ComponentModel.Description("Analyze Special Characters."), _
    System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue("yes")> _
    Public Property AnalyzeSpecialCharacters() As Boolean
        Get
            Return mSpecialCharacterAnalyze
        End Get
        Set(ByVal Value As Boolean)
            mSpecialCharacterAnalyze = Value
        End Set
    End Property
    'AnalyzeSpecialCharacter

    <System.ComponentModel.Category("NetworkFiles"), _
    System.ComponentModel.Description("Location of the upper case character neural network file"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property UpperCaseNetworkFile() As String
        Get
            ' Path properties reflect the last SetFiles call and are empty before the first run or
            ' map call.
            Return mUpperCaseNetworkPathFile
        End Get
    End Property
    'UppercaseNetworkFile

    <System.ComponentModel.Category("NetworkFiles"), _
    System.ComponentModel.Description("Location of the lower case neural network file"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property LowerCaseNetworkFile() As String
        Get
            Return mLowerCaseNetworkPathFile
        End Get
    End Property
    'LowerCaseNetworkFile

    <System.ComponentModel.Category("NetworkFiles"), _
    System.ComponentModel.Description("Location of the numeric neural network file"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property NumericNetworkFile() As String
        Get
            Return mNumericNetworkPathFile
        End Get
    End Property
    'NumericNetworkFile

    <System.ComponentModel.Category("NetworkFiles"), _
    System.ComponentModel.Description("Location of special character neural network file"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property SpecialNetworkFile() As String
        Get
            Return mSpecialNetworkPathFile
        End Get
    End Property
    'SpecialNetworkFile

    <System.ComponentModel.Category("NetworkFiles"), _
    System.ComponentModel.Description("Location of the network neural network file for the complete characterset"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property CharacterSetNetworkFile() As String
        Get
            Return mCharacterSetNetworkPathFile
        End Get
    End Property
    ' CharacterSetNetworkFile

    <System.ComponentModel.Category("TrainingFile"), _
    System.ComponentModel.Description("Location of the training file"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property TrainingFile() As String
        Get
            Return mTrainingPathFile
        End Get
    End Property
    'TrainingFile

    <System.ComponentModel.Category("MapFiles"), _
    System.ComponentModel.Description("Location of the CharacterSet Map file"), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property CharacterSetPathFile() As String
        Get
            Return mCharacterSetPathFile
        End Get
    End Property
    ' CharacterSetPathFile

    <System.ComponentModel.Category("MapFiles"), _
    System.ComponentModel.Description("File name of the CharacterSet Map"), _
    System.ComponentModel.Browsable(False), _
   System.ComponentModel.DefaultValue("")> _
    Public ReadOnly Property CharacterSetFile() As String
        Get
            Return mCharacterSetFile
        End Get
    End Property
    'CharacterSetMapFile

    <System.ComponentModel.Category("Registration"), _
    System.ComponentModel.DefaultValue("Standard"), _
    System.ComponentModel.Description("Product Name"), _
    System.ComponentModel.Browsable(True)> _
    Public Property ProductName() As String
        Get
            ' Registration values are trimmed and kept on the activation object, which
            ' ActivateFeature and the verification calls read.
            Return [AS].ProductName
        End Get
        Set(ByVal Value As String)
            [AS].ProductName = Value.Trim
        End Set
    End Property

    <System.ComponentModel.Category("Registration"), _
    System.ComponentModel.DefaultValue("Demo"), _
    System.ComponentModel.Description("Registered Customer Name"), _
    System.ComponentModel.Browsable(True)> _
    Public Property CustomerName() As String
        Get
            Return [AS].CustomerName
        End Get
        Set(ByVal Value As String)
            [AS].CustomerName = Value.Trim
        End Set
    End Property

    <System.ComponentModel.Category("Registration"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("Registered Order ID"), _
    System.ComponentModel.Browsable(True)> _
    Public Property OrderID() As String
        Get
            Return [AS].OrderID
        End Get
        Set(ByVal Value As String)
            [AS].OrderID = Value.Trim
        End Set
    End Property

    <System.ComponentModel.Category("Registration"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("RegistrationCodes"), _
    System.ComponentModel.Browsable(True)> _
    Public Property RegistrationCodes() As String
        Get
            Return [AS].RegistrationCodes
        End Get
        Set(ByVal Value As String)
            [AS].RegistrationCodes = Value.Trim
        End Set
    End Property

    <System.ComponentModel.Category("Registration"), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Description("ActivationKey"), _
    System.ComponentModel.Browsable(True)> _
    Public Property ActivationKey() As String
        Get
            Return [AS].ActivationKey
        End Get
        Set(ByVal Value As String)
            ' ProcessBarcode and ProcessText test this key, and ActivationBarcode compares it with
            ' SOLVER_KEY.
            [AS].ActivationKey = Value.Trim
        End Set
    End Property

    <System.ComponentModel.Category("Results"), _
    System.ComponentModel.Description("Integrate results to ListViews."), _
    System.ComponentModel.Browsable(False)> _
    Public Property Statistics() As Boolean
        Get
            Return mStatistics
        End Get
        Set(ByVal Value As Boolean)
            ' The feature number checked is the current ProductID. So IDs 0 to 2 accept the value
            ' only while QuickVerify passes, and any other ID forces False.
            If ActivateFeature([AS].ProductID) = False Then
                mStatistics = False
            Else
                mStatistics = Value ' boolean value passed
            End If
        End Set
    End Property
    'Statistics

    <System.ComponentModel.Category("Processing"), _
    System.ComponentModel.Description("Use Complete CharacterSet analysis in processing"), _
    System.ComponentModel.Browsable(False)> _
    Public Property UseCompleteCharacterSetAnalysis() As Boolean
        Get
            Return mUseCompleteCharacterSetAnalysis
        End Get
        Set(ByVal Value As Boolean)
            mUseCompleteCharacterSetAnalysis = Value
        End Set
    End Property
    ' UseCompleteCharacterSetAnalysis

    <System.ComponentModel.Category("Processing"), _
    System.ComponentModel.Description("Use Exception List in processing"), _
    System.ComponentModel.Browsable(False)> _
    Public Property UseExceptionAnalysis() As Boolean
        Get
            Return mUseExceptionAnalysis
        End Get
        Set(ByVal Value As Boolean)
            ' Controls whether the training list is loaded, whether patterns are looked up, and
            ' whether exceptions are cleared after each element.
            mUseExceptionAnalysis = Value
        End Set
    End Property
    'UseExceptionAnalysis

    <System.ComponentModel.Category("Processing"), _
    System.ComponentModel.Description("Use Attribute Analysis in processing"), _
    System.ComponentModel.Browsable(False)> _
    Public Property UseAttributeAnalysis() As Boolean
        Get
            Return mUseAttributeAnalysis
        End Get
        Set(ByVal Value As Boolean)
            ' On: diacritical marks and full attributes. Off: only the required attribute step.
            mUseAttributeAnalysis = Value
        End Set
    End Property
    'Attribute Analysis

    <System.ComponentModel.Category("Processing"), _
    System.ComponentModel.Description("Use Zones in processing"), _
    System.ComponentModel.Browsable(False)> _
    Public Property UseZoneAnalysis() As Boolean
        Get
            Return mUseZoneAnalysis
        End Get
        Set(ByVal Value As Boolean)
            ' Enables the per-word zone and twin processing that uses the whole-set network.
            mUseZoneAnalysis = Value
        End Set
    End Property
    'Zone Analysis

    <System.ComponentModel.Category("Processing"), _
    System.ComponentModel.Description("Use Statistical Analysis in processing"), _
    System.ComponentModel.Browsable(False)> _
    Public Property UseStatisticalAnalysis() As Boolean
        Get
            Return mUseStatisticalAnalysis
        End Get
        Set(ByVal Value As Boolean)
            ' Enables italics detection and Process_Rule_One for each word.
            mUseStatisticalAnalysis = Value
        End Set
    End Property
    'UseStatisticalAnalysis

#End Region

End Class
