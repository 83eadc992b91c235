-- 代替データベース（SQLite）用の見本データ：会社 1 のブランドと品番
INSERT INTO MAKER VALUES (1, 1, 'さくら工房');
INSERT INTO MAKER VALUES (1, 2, 'みなと商会');
INSERT INTO MAKER VALUES (1, 3, 'ひかり衣料');
INSERT INTO MAKER VALUES (1, 5, 'あおば雑貨');
INSERT INTO HINBAN VALUES (1, 1, 'A1001', '春物ブラウス', 1, 10, 1, 0, 0, 0, 0, 0, 1, 0, 1);
INSERT INTO HINBAN VALUES (1, 1, 'A1002', '綿シャツ', 1, 10, 1, 2, 0, 0, 0, 0, 1, 0, 1);
INSERT INTO HINBAN VALUES (1, 1, 'B2001', 'ウールコート', 4, 20, 2, 0, 0, 0, 0, 0, 2, 1, 2);
INSERT INTO HINBAN VALUES (1, 2, 'M0100', '帆布トート', 0, 30, 0, 0, 0, 0, 0, 0, 3, 0, 1);
INSERT INTO HINBAN VALUES (1, 2, 'M0200', '革ベルト', 0, 31, 0, 0, 0, 0, 0, 0, 3, 0, 1);
INSERT INTO HINBAN VALUES (1, 3, 'H3001', '麻ワンピース', 2, 11, 1, 1, 0, 0, 0, 0, 1, 2, 2);
INSERT INTO HINBAN VALUES (1, 3, 'H3002', '綿パンツ', 2, 12, 1, 0, 0, 0, 0, 0, 1, 0, 2);
INSERT INTO HINBAN VALUES (1, 5, 'Z5001', '陶器マグカップ', 0, 40, 0, 0, 0, 0, 0, 0, 4, 0, 3);
INSERT INTO HINBAN VALUES (1, 5, 'Z5002', 'ガラス花瓶', 0, 40, 0, 0, 0, 0, 0, 0, 4, 0, 3);
INSERT INTO HINBAN VALUES (1, 5, 'Z5003', '木製トレイ', 0, 41, 0, 0, 0, 0, 0, 0, 4, 0, 3);
INSERT INTO SNAME VALUES (1, 3, 1, '春');
INSERT INTO SNAME VALUES (1, 3, 2, '夏');
INSERT INTO SNAME VALUES (1, 3, 4, '冬');
