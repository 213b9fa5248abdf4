-- Sample data for the start: the designer's lists, a URL on localhost for each pair, two users; no current version.
INSERT INTO SecModule VALUES (1, 'SALES'), (2, 'ERP');
INSERT INTO SecConnection VALUES (1, 'Head Office'), (2, 'MPLS'), (3, 'Plant'), (4, 'InterNet');
INSERT INTO SecURL SELECT m.VID, c.VID, 'http://localhost/' || lower(m.VName) || '/' || c.VID || '/Login.aspx?UserID='
    FROM SecModule m, SecConnection c;
INSERT INTO SecUser (UserName, Password, Usersecflage) VALUES ('demo', 'demo', '00'), ('guest', 'guest', '01');
