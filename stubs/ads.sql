CREATE TABLE cav_adsbylocation (id INTEGER PRIMARY KEY, country_name NVARCHAR(100), ad_file NVARCHAR(260));
INSERT INTO cav_adsbylocation VALUES (1, 'India', 'india.html');
INSERT INTO cav_adsbylocation VALUES (2, 'Germany', 'germany.html');
