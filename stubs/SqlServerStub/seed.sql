-- Seed of the SQL Server stand-in: the host tables that the library and the tool read, in their plainest form.

-- the library's licence data (License.vb): one row
CREATE TABLE mst_システム情報 (
    system_体験版期限日 NVARCHAR(200),
    system_製品版期限日 NVARCHAR(200),
    system_キーなし期限日 NVARCHAR(200),
    system_ライセンス認証結果 BIT,
    system_ライセンス認証日時 NVARCHAR(200),
    system_製品版プロダクト NVARCHAR(200)
);
INSERT INTO mst_システム情報 (system_ライセンス認証結果) VALUES (0);

-- the tool's operators (PasswordForm)
CREATE TABLE mst_担当者 (担当者_名 NVARCHAR(40), 担当者_パスワード NVARCHAR(20));
INSERT INTO mst_担当者 VALUES ('担当者1', '1234');

-- sales, the self-register slips that belong to them, and the payment settlement saved for a slip (FormMain)
CREATE TABLE sales (sales_id INTEGER PRIMARY KEY, sales_売上年月日 NVARCHAR(10), sales_カルテ番号 NVARCHAR(20), sales_顧客姓名 NVARCHAR(40), sales_ペット名 NVARCHAR(40));
CREATE TABLE selfreg (selfreg_id INTEGER PRIMARY KEY, selfreg_伝票番号 NVARCHAR(16), selfreg_作成日時 NVARCHAR(19), selfreg_金額 INTEGER, sales_id INTEGER);
CREATE TABLE selfreg_settlement (selfreg_id INTEGER PRIMARY KEY, selfreg_支払種別 INTEGER, selfreg_決済種別 NVARCHAR(40));
INSERT INTO sales VALUES (1, '2026/12/01', 'K0001', '顧客 太郎', 'ポチ');
INSERT INTO selfreg VALUES (1, '2026120100000001', '2026/12/01 10:15:00', 5500, 1);
