CREATE TABLE 用户注册表 (
  编号 INTEGER PRIMARY KEY AUTOINCREMENT,
  申请的域名 TEXT,
  用户名 TEXT,
  电话 TEXT,
  电子信箱 TEXT,
  其它说明 TEXT
);
