-- The template database Data.mdb, empty. Off Windows it is an SQLite file that the build makes with sqlite3
-- and the Jet stand-in in stubs/ opens; 顧客情報 and 料金情報 are Jet's saved queries, here views. As in Jet, text
-- compares without regard to case, and a Long column refuses what it cannot hold (text, or out of range).
CREATE TABLE 顧客マスタ (顧客ID INTEGER PRIMARY KEY AUTOINCREMENT, 顧客CD TEXT(5) COLLATE NOCASE,
    顧客 TEXT(255) COLLATE NOCASE);
CREATE TABLE サイズマスタ (サイズID INTEGER PRIMARY KEY AUTOINCREMENT, サイズ TEXT(255) COLLATE NOCASE);
CREATE TABLE 地域マスタ (地域ID INTEGER PRIMARY KEY AUTOINCREMENT, 地域 TEXT(255) COLLATE NOCASE);
CREATE TABLE 料金マスタ (料金ID INTEGER PRIMARY KEY AUTOINCREMENT, 顧客ID INTEGER, サイズID INTEGER, 地域ID INTEGER,
    料金 INTEGER DEFAULT 0 CHECK (料金 BETWEEN -2147483648 AND 2147483647));
CREATE VIEW 顧客情報 AS
    SELECT 顧客ID, 顧客CD, 顧客, 顧客CD || ' ' || 顧客 AS 表示 FROM 顧客マスタ ORDER BY 顧客CD;
CREATE VIEW 料金情報 AS
    SELECT 料金マスタ.料金ID AS 料金ID, 料金マスタ.顧客ID AS 顧客ID, 料金マスタ.サイズID AS サイズID,
        料金マスタ.地域ID AS 地域ID, サイズマスタ.サイズ AS サイズ, 地域マスタ.地域 AS 地域, 料金マスタ.料金 AS 料金
    FROM (料金マスタ INNER JOIN サイズマスタ ON 料金マスタ.サイズID = サイズマスタ.サイズID)
        INNER JOIN 地域マスタ ON 料金マスタ.地域ID = 地域マスタ.地域ID
    ORDER BY 料金マスタ.顧客ID, 料金マスタ.サイズID, 料金マスタ.地域ID;
