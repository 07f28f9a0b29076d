-- Stand-in: example pages of one logbook, in place of the logbook that the program's owner keeps.
-- Page 1 carries the totals forward; pages 2 to 4 are dated or closed; page 5 is the open page.
INSERT INTO Pagecdv (N_PAGE, N_CARNET, D_ATE, CLOTURE, TJ_SOLO, TN_SOLO, TJ_DC, TN_DC, TMJ_CP, TEQJ, TINSDC, TSIMU, TIFR, TITT, T_ATT)
VALUES (1, 1, '2024-01-31', 1, 12.45, 3.20, 40.10, 2.05, 6.30, 1.15, 4.40, 2.00, 10, 0.45, 120);
INSERT INTO Pagecdv (N_PAGE, N_CARNET, D_ATE, CLOTURE, JSOLO, JDC, MJCP, SIMU, IFR, ATTERRO)
VALUES (2, 1, '2024-03-15', 1, 1.30, 2.50, 0.40, 1.00, 2, 6);
INSERT INTO Pagecdv (N_PAGE, N_CARNET, D_ATE, CLOTURE, JSOLO, NSOLO, NDC, EQJ, ITT, ATTERRO)
VALUES (3, 1, '2024-05-02', 1, 0.50, 1.10, 0.55, 0.30, 0.20, 4);
INSERT INTO Pagecdv (N_PAGE, N_CARNET, CLOTURE, JDC, INSDC, IFR, ATTERRO)
VALUES (4, 1, 1, 1.05, 0.45, 1, 2);
INSERT INTO Pagecdv (N_PAGE, N_CARNET, JSOLO, ATTERRO)
VALUES (5, 1, 0.35, 1);
