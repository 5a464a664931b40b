-- Stand-in for the host system's Access database B_db\B8ProDB.mdb: the tables and columns that the
-- SQL in DBImage.vb, DBRank.vb and MainMaster reads and writes, as a SQLite database for the OleDb
-- stand-in (stubs/OleDb), and one sample property.
CREATE TABLE B_取扱物件 (物件番号 INTEGER PRIMARY KEY, 物件分類 INTEGER NOT NULL DEFAULT 0, 公開オプション INTEGER NOT NULL DEFAULT 0, HP公開 INTEGER NOT NULL DEFAULT 0, 種別 INTEGER NOT NULL DEFAULT 0);
CREATE TABLE B_不要物件 (物件番号 INTEGER PRIMARY KEY, 物件分類 INTEGER NOT NULL DEFAULT 0, 公開オプション INTEGER NOT NULL DEFAULT 0, HP公開 INTEGER NOT NULL DEFAULT 0, 種別 INTEGER NOT NULL DEFAULT 0);
CREATE TABLE 画像マスタ (ID INTEGER PRIMARY KEY AUTOINCREMENT, 物件番号 INTEGER NOT NULL, 種類 INTEGER NOT NULL, 表示順 INTEGER NOT NULL, 公開 INTEGER NOT NULL DEFAULT 0, 画像公開 INTEGER NOT NULL DEFAULT 0, コメント TEXT, 簡易コメント TEXT);
CREATE TABLE 画像ランクマスタ (番号 INTEGER NOT NULL, 切替フラグ INTEGER NOT NULL, ランク名称 TEXT, 表示順位 INTEGER, PRIMARY KEY (番号, 切替フラグ));
INSERT INTO B_取扱物件 (物件番号, 物件分類, 公開オプション, HP公開, 種別) VALUES (1001, 0, 1, 1, 0);
