Module SqlScript
    Public Create_DatabaseFileAndSetting As String = "

--Declare 
--		@NameDB Nvarchar(255) = 'DB_ClinicMate',
--		@Namemdf Nvarchar(255) = 'DB_ClinicMate',
--		@Nameldf Nvarchar(255) = 'DB_ClinicMate_log',
--		@AdrDB Nvarchar(Max) = N'D:\Project\Db''s\Db_ClinicMate'
		
--		Set @AdrDB = Replace(@AdrDB,'''','''''');

DECLARE  @SQLEXECRUN	AS		NVARCHAR(MAX) =''
SET @SQLEXECRUN = 'CREATE DATABASE ' +  QUOTENAME(@NameDB) + ' 
 CONTAINMENT = NONE 
 ON  PRIMARY 
( NAME = ' + 'N''' + @Namemdf + ''', FILENAME = ' + 'N''' + @AdrDB + '\' + @Namemdf + '.mdf' + ''', SIZE = 8192KB , MAXSIZE = UNLIMITED, FILEGROWTH = 65536KB )
 LOG ON 
( NAME = ' + 'N''' + @Nameldf + ''', FILENAME = ' + 'N''' + @AdrDB + '\'  + @Nameldf + '.ldf' + ''', SIZE = 8192KB , MAXSIZE = 2048GB , FILEGROWTH = 65536KB )
 COLLATE Persian_100_CI_AI_SC_UTF8 WITH LEDGER = OFF

ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ANSI_NULL_DEFAULT OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ANSI_NULL_DEFAULT OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ANSI_NULLS OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ANSI_PADDING OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ANSI_WARNINGS OFF
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ARITHABORT OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET AUTO_CLOSE OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET AUTO_SHRINK OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET AUTO_UPDATE_STATISTICS ON 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET CURSOR_CLOSE_ON_COMMIT OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET CURSOR_DEFAULT  GLOBAL 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET CONCAT_NULL_YIELDS_NULL OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET NUMERIC_ROUNDABORT OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET QUOTED_IDENTIFIER OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET RECURSIVE_TRIGGERS OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ENABLE_BROKER 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET AUTO_UPDATE_STATISTICS_ASYNC OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET DATE_CORRELATION_OPTIMIZATION OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET TRUSTWORTHY OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET ALLOW_SNAPSHOT_ISOLATION OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET PARAMETERIZATION SIMPLE 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET READ_COMMITTED_SNAPSHOT OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET HONOR_BROKER_PRIORITY OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET RECOVERY FULL 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET MULTI_USER 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET PAGE_VERIFY CHECKSUM  
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET DB_CHAINING OFF 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET FILESTREAM( NON_TRANSACTED_ACCESS = OFF ) 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET TARGET_RECOVERY_TIME = 60 SECONDS 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET DELAYED_DURABILITY = DISABLED 
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET QUERY_STORE = OFF
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' SET READ_WRITE
ALTER DATABASE ' +  QUOTENAME(@NameDB) +  ' COLLATE Persian_100_CI_AI_SC_UTF8'

EXEC sp_executesql @SQLEXECRUN
SET @SQLEXECRUN = 'USE ' +  QUOTENAME(@NameDB) + '; ALTER DATABASE SCOPED CONFIGURATION SET IDENTITY_CACHE = OFF'
EXEC sp_executesql @SQLEXECRUN

"

    Public CreateColumnsBitAndCheckBasicDataInserted As String = "
--Declare		
--		@TableName Nvarchar(500)= 'BaseSetting',
--		@ColumnNames Nvarchar(MAX) = 'CurrencyUnit_BasicData,City,Address'

-- بررسی وجود ستون‌ها در جدول
Select
		---- عدد 1 یعنی تمامی ستون های وارد شده وجود دارند
		---- عدد 0 یعنی حداقل یکی از ستون های وارد شده وجود نــــدارند
		Cast(IIF(Sum(s.[Status]) = 0 , 1 , 0) As Bit)
	From
		(
			Select
					c.[Value] ColumnName,
					   Case 
						   When Exists
							   (
								   Select
											1 
										From Information_Schema.Columns As s
										Where	s.[TABLE_NAME] = @TableName
										And		s.[COLUMN_NAME] = c.[Value]
							   )
						   Then 0
						   Else 1
					   End
					As Status
				From String_split(@ColumnNames, ',') c
		) As s
"
    ''' <summary>
    ''' Appends one DROP per view, procedure, scalar or inline function, and trigger, then one DROP
    ''' TYPE per user-defined type, and runs everything as one batch; tables stay. The left join
    ''' skips dbo functions that default constraints reference. Triggers drop first, then views,
    ''' procedures and functions, newest first within each kind, and types go last, so dependents
    ''' usually go before what they use.
    ''' </summary>
    Public DropScriptWithoutTable As String = "
Declare @sql NVARCHAR(MAX) = N'';
SELECT 
		 @sql = @sql + 
		 N' DROP ' +
						CASE 
							WHEN type = 'V' THEN 'VIEW'
							WHEN type = 'P' THEN 'Procedure'
							WHEN type = 'FN' OR type = 'IF' THEN 'Function'
							WHEN type = 'TR' THEN 'Trigger'
						END + ' ' 
					   + QUOTENAME(SCHEMA_NAME(schema_id)) 
					   + N'.' + QUOTENAME(name) + CHAR(13)+CHAR(10)
FROM sys.objects As s
left Join (
			select 
					o.[object_id]
					--,ref_o.type_desc as object_type
				from sys.objects o
				join sys.sql_expression_dependencies dep on o.object_id = dep.referenced_id
				join sys.objects ref_o on dep.referencing_id = ref_o.object_id
				where o.type in ('FN', 'TF', 'IF', 'TR')
				  and schema_name(o.schema_id) = 'dbo'  -- put schema name here
				  And	ref_o.type_desc = 'DEFAULT_CONSTRAINT'
				Group By o.[object_id]
			) As u On u.[object_id] = s.[object_id]
WHERE type IN ('V','P','FN','IF', 'TR')
And		u.[object_id] Is Null
ORDER By	CASE 
				WHEN type = 'TR' THEN 0
				WHEN type = 'V' THEN 1
				WHEN type = 'P' THEN 2
				WHEN type = 'FN' OR type = 'IF' THEN 3
			END,
			s.[create_date] Desc
select  @sql = @sql + N'DROP type ' + quotename(schema_name(schema_id)) + '.' + quotename(name) + CHAR(13)+CHAR(10)
		from sys.types
		where is_user_defined = 1

Exec sp_executesql @sql
"
    Public ScriptExistsAll As String = "
--DECLARE @Name AS NVARCHAR(255) = 'FAutoDocBuyHeader'
---------------------Exists---------------------------------------
IF	EXISTS (SELECT 1 FROM sys.procedures AS t WHERE t.[name] = @Name) OR -----Procedures
	EXISTS (SELECT 1 FROM sys.TABLES WHERE  name=@Name) OR -------------------Table
	EXISTS (SELECT 1 FROM sys.triggers AS t WHERE t.[name] = @Name) OR  ------Trigger
	EXISTS (SELECT 1 FROM sys.types AS t WHERE t.[name] = @Name) OR ----------Type
	EXISTS (SELECT 1 FROM sys.views WHERE NAME = @Name) OR -------------------View
	EXISTS (SELECT 1 FROM sys.objects WHERE  ---------------------------------Function
					object_id = OBJECT_ID(N'[dbo].['+ @Name +']')
					AND type IN ( N'FN', N'IF', N'TF', N'FS', N'FT' ))
BEGIN
	Select CAST(1 AS BIT) AS ProceduresExists
END
ELSE
BEGIN
	Select CAST(0 AS BIT) AS ProceduresExists
END
"
    Public DropTableScript As String = "
IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(@TableName) AND type in (N'U'))
Begin
	DECLARE @SQlExecRun AS NVARCHAR(MAX) = ''
	SET	@SQlExecRun = 'DROP TABLE ' + @TableName 
	EXEC sp_executesql @SQlExecRun
End
"
End Module
