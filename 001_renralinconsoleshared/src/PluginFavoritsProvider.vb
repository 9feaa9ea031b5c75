' Stores favourite plugin menu entries per user in the SYS_FavoritesPlugins table on the
' application's SQL Server connection. The shared constructor creates the table the first time the
' class is used, so it exists before any insert. Adding an entry places it at the next MenuIndex
' for that user and menu key, removes old entries beyond a fixed window, and then asks the main
' form, through reflection, to refresh the favourites display.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports renralin.framework
Imports belrevex.extensions.database

Public Class PluginFavoritsProvider

    ''' <summary>
    ''' Each access reads the connection from goData again; CType throws if that object is not a
    ''' SqlConnection.
    ''' </summary>
    Private Shared ReadOnly Property _connectionABX() As SqlConnection
        Get
            Return CType(goData.oAppData.oConnection, SqlConnection)
        End Get
    End Property

    ''' <summary>
    ''' Runs once, before the first access to any shared member; the SQL repeats the existence
    ''' check, so a concurrent creation does not fail.
    ''' </summary>
    Shared Sub New()
        If Not _connectionABX.TableExists("SYS_FavoritesPlugins") Then
            ' The primary key (MenuKey, MenuIndex, UserID) requires distinct indexes for one
            ' user's entries under one key, and AddFavoritEntry supplies them.
            _connectionABX.ExecuteSQL("IF NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[SYS_FavoritesPlugins]') AND type in (N'U'))" & ControlChars.NewLine &
                                       "BEGIN" & ControlChars.NewLine &
                                       "CREATE TABLE [dbo].[SYS_FavoritesPlugins](" & ControlChars.NewLine &
                                       ControlChars.Tab & "[MenuKey] [nvarchar](250) NOT NULL," & ControlChars.NewLine &
                                       ControlChars.Tab & "[MenuIndex] [int] NOT NULL," & ControlChars.NewLine &
                                       ControlChars.Tab & "[UserID] [int] NOT NULL," & ControlChars.NewLine &
                                       ControlChars.Tab & "[Plugin] [nvarchar](200) NOT NULL," & ControlChars.NewLine &
                                       ControlChars.Tab & "[FormKey] [nvarchar](100) NULL," & ControlChars.NewLine &
                                       ControlChars.Tab & "[MenuCaption] [nvarchar](50) NOT NULL," & ControlChars.NewLine &
                                       ControlChars.Tab & "[Parameter] [nvarchar](max) NULL," & ControlChars.NewLine &
                                       " CONSTRAINT [PK_SYS_FavoritesPlugins] PRIMARY KEY CLUSTERED " & ControlChars.NewLine &
                                       "(" & ControlChars.NewLine &
                                       ControlChars.Tab & "[MenuKey] ASC," & ControlChars.NewLine &
                                       ControlChars.Tab & "[MenuIndex] ASC," & ControlChars.NewLine &
                                       ControlChars.Tab & "[UserID] ASC" & ControlChars.NewLine &
                                       ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" & ControlChars.NewLine &
                                       ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]" & ControlChars.NewLine &
                                       "END")
        End If
    End Sub


    Public Shared Sub AddFavoritEntry(plugin As String, key As String, formkey As String, caption As String, parameter As String)
        Dim userid = goUserData.UserID

        ' The key is embedded in the SQL text, so a null key becomes empty and single quotes are
        ' doubled; MAX yields NULL, read as Nothing, when the user has no rows for this key.
        Dim index = _connectionABX.ExcecuteScalar(Of Integer?)($"SELECT MAX([MenuIndex]) FROM [SYS_FavoritesPlugins] WHERE [UserID] = {userid} AND [MenuKey] = '{If(key, String.Empty).Replace("'", "''")}'")
        ' The first entry gets 0, and later entries get the maximum plus one: a maximum of 4 gives
        ' 5. Because the maximum only grows, indexes are never reused after deletes.
        index = If(index, -1) + 1

        Dim sql As String = "INSERT INTO [SYS_FavoritesPlugins] ([MenuKey],[MenuIndex],[Plugin],[FormKey], [UserID],[MenuCaption], [Parameter]) VALUES (@key, @index,@plugin,@form, @user, @caption, @parameter)"

        Dim params As New Dictionary(Of String, Object)
        params.Add("@key", key)
        params.Add("@index", index)
        params.Add("@plugin", plugin)
        params.Add("@form", formkey)
        params.Add("@user", userid)
        params.Add("@caption", caption)
        params.Add("@parameter", parameter)

        _connectionABX.ExecuteSQL(sql, params)

        ' For example, inserting index 9 deletes MenuIndex below 1, which is index 0, leaving
        ' indexes 1 to 9; at index 8 the bound is 0, so nothing is removed.
        If index > 7 Then
            sql = "DELETE FROM [SYS_FavoritesPlugins] WHERE [MenuKey] = @key AND [UserID] = @user AND [MenuIndex] < @index - 8"

            _connectionABX.ExecuteSQL(sql, params)
        End If


        Dim form As Form = mdlGlobalConsole.goApplicationMainForm
        If form IsNot Nothing Then
            ' The method is found by name on the form's runtime type, and the first match is
            ' called with no arguments; a form without it is skipped without error.
            Dim method = form.GetType().GetMethods().FirstOrDefault(Function(m) m.Name = "ResetPluginFavoritsVisibility")
            method?.Invoke(form, Nothing)
        End If
    End Sub
End Class
