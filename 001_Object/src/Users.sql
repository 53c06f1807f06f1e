CREATE TABLE Users ([user] varchar(100), password varchar(100), authority int);
