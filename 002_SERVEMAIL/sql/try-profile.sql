-- A profile for a try of the service (run after EMLProfiler.sql): e-mail account 1 is
-- user1@profiler.test on the local mail servers (password pass1, encrypted as the config program
-- does); every mail of its inbox is saved into /tmp/emlp-try/mails and deleted from the inbox.
INSERT INTO TBDD_EMAIL_ACCOUNT (NAME, EMAIL_FROM, EMAIL_SMTP, EMAIL_USER, EMAIL_PW, PORT, PORT_IN, AUTH_TYPE)
VALUES ('Try', 'user1@profiler.test', '127.0.0.1', 'user1@profiler.test', 'YTRpvVUGApmdU2UfH5YLrjELxDdgZbj/ZvG5HGK6OtE=', 587, 993, 'TLS');
INSERT INTO TBEMLP_POLL_PROFILES (PROFILE_NAME, POLL_TYPE, EMAIL_CONF_ID) VALUES ('Try', 'IMAP', 1);
INSERT INTO TBEMLP_POLL_PROCESS (PROCESS_NAME, STEP_NAME, PROFILE_ID, PATH_EMAIL_TEMP, PATH_EMAIL_ERRORS, DELETE_MAIL)
VALUES ('Save Mail', 'Every mail', 1, '/tmp/emlp-try/mails', '/tmp/emlp-try/errors', 1);
INSERT INTO TBEMLP_POLL_STEPS (PROCESS_ID, STEP_NAME) VALUES (1, 'Every mail');
UPDATE TBEMLP_CONFIG SET CHECK_INTERVALL_MINUTES = 1 WHERE GUID = 1;
