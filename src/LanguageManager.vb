Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

''' <summary>
''' フォームの表示言語を管理します。
''' </summary>
Public Class LanguageManager

    ''' <summary>
    ''' 表示言語を管理するフォーム
    ''' </summary>
    Private form As Form

    'コンストラクタ
    Public Sub New(ByVal form As Form)
        Me.form = form
    End Sub

    ''' <summary>
    ''' 表示言語のカルチャ名です。String.Empty はシステムの言語を表します。
    ''' </summary>
    Private userLanguageValue As String = String.Empty
    Public Property UserLanguage As String
        Get
            Return Me.userLanguageValue
        End Get
        Set(ByVal value As String)
            Dim culture As CultureInfo
            Dim resources As ComponentResourceManager

            ' Nothing and an empty string both mean the system language, and both are stored as
            ' String.Empty.
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
                culture = CultureInfo.InstalledUICulture
            Else
                ' An unknown culture name throws here, before the stored value or the thread's
                ' culture has changed.
                culture = New CultureInfo(value)
            End If
            Me.userLanguageValue = value

            ' The thread's UI culture is changed too, so resources loaded later on this thread use
            ' the same language.
            Thread.CurrentThread.CurrentUICulture = culture

            'フォームのリソースを適用し直す
            resources = New ComponentResourceManager(Me.form.GetType())
            ' "$this" is the key under which the designer stores the form's own resources, such as
            ' its caption.
            resources.ApplyResources(Me.form, "$this", culture)
            ApplyResources(resources, Me.form.Controls, culture)
        End Set
    End Property

    ' コントロールとその子コントロール、リストビューの列にリソースを適用する
    Private Shared Sub ApplyResources(ByVal resources As ComponentResourceManager, ByVal controls As Control.ControlCollection, ByVal culture As CultureInfo)
        For Each control As Control In controls
            ' Each control's resources are looked up by its Name. A control whose name has no
            ' entries in the resources keeps its current values.
            resources.ApplyResources(control, control.Name, culture)

            If TypeOf control Is ListView Then
                ' Column headers are not part of Controls, so the columns of a ListView are
                ' relabelled separately by their own names.
                For Each column As ColumnHeader In DirectCast(control, ListView).Columns
                    resources.ApplyResources(column, column.Name, culture)
                Next
            End If

            ' This recursive call reaches controls nested in containers at any depth.
            ApplyResources(resources, control.Controls, culture)
        Next
    End Sub
End Class
