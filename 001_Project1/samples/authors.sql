CREATE TABLE Authors (Au_ID INTEGER PRIMARY KEY, Author TEXT, [Year Born] INTEGER);
INSERT INTO Authors VALUES (1, 'Jacobs, Russell', 1950);
INSERT INTO Authors VALUES (2, 'Metzger, Philip W.', 1947);
INSERT INTO Authors VALUES (3, 'Boddie, John', 1958);
