Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Imports System
Imports System.Threading
Imports solleVanFile
Imports dalteVia
Imports DalteVia.DSBase



#Region "ASI Errors Enumeration"
Module gmASI_Errors

    Public Const ASI_DEBUG As Boolean = False
    ''' <summary>
    ''' Every member has an explicit value, so reordering or inserting members never shifts the
    ''' existing codes. Keep new codes inside their series' range.
    ''' </summary>
    Public Enum ASI_ERRORS
        ''' <summary>
        ''' Stands apart from the numbered series below. 6 is the Visual Basic runtime error number
        ''' for overflow.
        ''' </summary>
        OVERFLOW = 6

        ' Error 50700 series are used for encryption related errors
        'Crypt error50700 30702 Error opening cryptography key 50701 Error creating cryptography hash 50702 Error processing data for cryptography hash 50703 Error signing cryptography hash 50704 Error getting the cryptography key 50705 Error validating the cryptography hash (check your Settings.dkey file) 50706 Error deriving the encryption key from the cryptography hash 50707 Error decrypting cryptography string 50708 Error encrypting the cryptography key 50709 Error finding a valid key container for the current user. 50710 Your username couldn't be found.
        ASI_ERROR_CryptAcquireContext = 50700
        ASI_ERROR_CryptCreateHash = 50701
        ASI_ERROR_CryptHashData = 50702
        ASI_ERROR_CryptSignHash = 50703
        ASI_ERROR_CryptGetUserKey = 50704
        ASI_ERROR_CryptVerifySignature = 50705
        ASI_ERROR_CryptDeriveKey = 50706
        ASI_ERROR_CryptDecrypt = 50707
        ASI_ERROR_CryptEncrypt = 50708
        ASI_ERROR_GetKeyContainer = 50709
        ASI_ERROR_GetUserName = 50710
        ASI_ERROR_InitUserFail = 50711
        ASI_ERROR_CryptGenKey = 50712

        ' Error 60000 series are used for Database server lcvel errors

        'Database 60000 Timeout 60010 User “{user}” login failed. (Check logon credentials) 60011 arising from System.Data.SqlClient.SqlException: Login failed for user ' '. 60020 SqlClient.SqlException: Invalid userid. 60030 SqlClient.SqlException: Invalid password 60040 SqlClient.SqlException: Permission denied {database/table/procedure} 60050 SqlClient.SqlException: Could not execute. 60060 SqlClient.SqlException: Network error 60070 SqlClient.DbException: 'Cannot open database "" requested by the login. The login failed.' 60071 SqlClient.DbException: 'Cannot open database "" requested by the login. User not able to access this database.' 60080 SqlClient.DbException: 'The transaction log is full due to 60090 SqlClient.DbException 'System.InvalidOperationException: ExecuteReader requires an open and available Connection. The connection's current state is closed.' 60100 SqlException: Delete statement conflicted with the foreign key ... 60110 SqlException: ...duplicate key ... pk_cell_id...60110 60120 Data Server not configured prior to connection attempt.

        'Database 60000 Timeout
        ASI_ERROR_DB_CONNECTION_TIMEOUT = 60000
        'Database 60010 User “{user}” login failed. (Check logon credentials)
        ASI_ERROR_DB_LOGIN_FAILED = 60010
        'Database 60011 arising from System.Data.SqlClient.SqlException: Login failed for user ' '.60011
        ASI_ERROR_DB_LOGIN_FAILED_FOR_TRUSTED_CONNECTION = 60011
        'Database 60020 SqlClient.SqlException: Invalid userid.

        ASI_ERROR_DB_INVALID_USERID = 60020
        'Database 60030 SqlClient.SqlException: Invalid password
        ASI_ERROR_DB_INVALID_PASSWORD = 60030
        'Database 60040 SqlClient.SqlException: Permission denied {database/table/procedure}
        ASI_ERROR_DB_PERMISSION_DENIED = 60040
        'Database 60050 SqlClient.SqlException: Could not execute.
        ASI_ERROR_DB_CANNOT_EXECUTE_SP = 60050
        'Database 60060 SqlClient.SqlException: Network error
        ASI_ERROR_DB_NETWORK_ERROR = 60060
        'Database 60070 SqlClient.DbException: 'Cannot open database "" requested by the login. The login failed.'
        ASI_ERROR_DB_INVALID_DATABASE_NAME = 60070
        'Database 60071 SqlClient.DbException: 'Cannot open database "" requested by the login. User not able to access this database.'
        ASI_ERROR_DB_INVALID_DATABASE_USER = 60071

        'Database 60080 SqlClient.DbException: 'The transaction log is full due to
        ASI_ERROR_DB_TRANSACTION_LOG_FULL = 60080
        'Database 60090 SqlClient.DbException 'System.InvalidOperationException: ExecuteReader requires an open and available Connection. The connection's current state is closed.'
        ASI_ERROR_DB_CONNECTION_NOT_OPEN = 60090
        'Database 60100 SqlException: Delete statement conflicted with the foreign key ...
        ASI_ERROR_DB_DELETE_FAILED_FOREIGN_KEY_CONSTRAINT = 60100
        'Database 60110 SqlException: ...duplicate key ... pk_cell_id...60110 60
        ASI_ERROR_DB_DUPLICATE_KEY_CONSTRAINT = 60110
        'Database 60120 Data Server not configured prior to connection attempt
        ASI_ERROR_DB_SERVER_NOT_SET = 60120

        ' Error 70000 series are used for File and Directory related errors

        'File and directory 70000 Selected file does not exist 70010 File already exists. (Check if the file exists, otherwise if you think the file is missing or corrupted then contact your administrator for assistance.) 70020 New file couldn't be created. Do you have permission to write to this directory? 70030 The selected directory does not exist or is not accessible. 70040 No records were found to match the given criteria. 70050 Username or password was incorrect 70060 Declined elevated permissions
        ASI_ERROR_FILE_DOES_NOT_EXIST = 70000
        ' 70010 File already exists. (Check if the file exists, otherwise if you think the file is missing or corrupted then contact your administrator for assistance.)
        ASI_ERROR_FILE_ALREADY_EXISTS = 70010
        ' 70020 New file couldn't be created. Do you have permission to write to this directory?
        ASI_ERROR_FILE_COULD_NOT_BE_CREATED = 70020
        ' 70030The selected directory does not exist or is not accessible.
        ASI_ERROR_DIRECTORY_DOES_NOT_EXIST = 70030
        ' 70040No records were found to match the given criteria.
        ASI_ERROR_NO_RECORDS_FOUND = 70040
        ' 70050Username or password was incorrect
        ASI_ERROR_LOGON_FAILURE = 70050
        ' 70060Declined elevated permissions
        ASI_ERROR_ENC_PWD_FAILURE = 70060

        ' Error 80000 series are used for Terminal Services Connections
        ASI_ERROR_RAS_CONNECTION_FAILED = 80000
        ' generic asi error range: 90000 to 95000 file and directory range: 70000 to 75000 terminal service range: 80000 to 85000 error 70010 lets the user know that the file(s) exist and confirm their action error 70020 lets the user know that the new file couldn't be created

    End Enum
End Module
#End Region

''' <summary>
''' Looks up DataTable columns by name without regard to case, and reads row values only when
''' the column exists.
''' </summary>
Public Class Helper

    ''' <summary>
    ''' Resolves through the row's owning table, so a Nothing row throws rather than returning
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetColumnName(row As DataRow, name As String) As String
        Return GetColumnName(row.Table, name)
    End Function

    Public Shared Function GetColumnName(table As DataTable, name As String) As String
        Return GetColumnName(table.Columns, name)
    End Function

    ''' <summary>
    ''' Linear scan in column order. If two names differ only by case, the first one wins.
    ''' </summary>
    Public Shared Function GetColumnName(collection As DataColumnCollection, name As String) As String
        For Each n As DataColumn In collection
            ' Uses an invariant-culture comparison so the match does not vary with the
            ' machine's locale. For example, "ServerName" matches a column named "SERVERNAME".
            If String.Compare(n.ColumnName, name, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                ' Returns the column's stored spelling so the row indexer is given an exact
                ' name.
                Return n.ColumnName
            End If
        Next
        ' Also returned for an empty collection. Callers treat it as "column not present".
        Return Nothing
    End Function

    Public Shared Function TryFetchValue(Of T)(row As DataRow, name As String, ByRef value As T) As Boolean
        Dim columnName As String = GetColumnName(row, name)
        ' On a missing column the result is False and value keeps whatever the caller passed
        ' in.
        If columnName = Nothing Then
            Return False
        End If
        ' Every stored value is passed through, DBNull included. The Object result is
        ' converted to T here, so a value that cannot convert throws instead of returning
        ' False.
        value = row(columnName)
        Return True
    End Function

    ''' <summary>
    ''' Like TryFetchValue, but False also covers a present column whose value is Nothing or
    ''' DBNull. In both False cases value is left untouched.
    ''' </summary>
    Public Shared Function TryFetchNonNullValue(Of T)(row As DataRow, name As String, ByRef value As T) As Boolean
        Dim columnName As String = GetColumnName(row, name)
        If columnName = Nothing Then
            Return False
        End If
        Dim v As Object = row(columnName)
        ' Both checks are needed: a row built in code can hold Nothing, while a
        ' database-filled row holds DBNull.
        If v IsNot Nothing AndAlso Not IsDBNull(v) Then
            ' Conversion to T happens here, so a type mismatch throws rather than returning
            ' False.
            value = v
            Return True
        End If
        Return False
    End Function
End Class
