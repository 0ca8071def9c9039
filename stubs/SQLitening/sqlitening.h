/* Stand-in for the SQLitening client/server: what the library (sqlitening.c) and the server
   (server.c) share. A request or a reply is a list of fields; len -1 is a NULL field. */
typedef struct { int n, cap; char **v; int *len; } msg;

void msg_add(msg *m, const char *s, int len);
void msg_free(msg *m);
int sl_send(int fd, msg *m);
int sl_recv(int fd, msg *m);
void sl_dispatch(msg *q, msg *r);

#define SL_PORT 47011
