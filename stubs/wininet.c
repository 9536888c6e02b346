/*
 * Stand-in for wininet.dll, a Windows DLL that cannot be had here. It holds only the functions
 * DBDownloadForm and DBDownloadTask call: InternetOpenA, InternetOpenUrlA, InternetReadFile (into
 * a string buffer or a byte array: both declared forms pass a pointer) and InternetCloseHandle.
 * It fetches with libcurl, handing data on as it arrives: INTERNET_OPEN_TYPE_DIRECT (1) goes straight out,
 * INTERNET_OPEN_TYPE_PRECONFIG (0) through the proxy set in the user's registry (Internet
 * Settings, ProxyEnable and ProxyServer, in Mono's ~/.mono/registry). Handles are small numbers.
 * Built as libwininet.so, which Mono loads for "wininet.dll".
 */
#include <curl/curl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_HANDLES 64

static struct {
    int used, access, done;
    CURL *easy;
    CURLM *multi;
    char *data;
    size_t len, pos;
} handles[MAX_HANDLES];

short InternetCloseHandle(int handle);

static int new_handle(int access)
{
    for (int i = 0; i < MAX_HANDLES; i++)
        if (!handles[i].used) {
            memset(&handles[i], 0, sizeof handles[i]);
            handles[i].used = 1;
            handles[i].access = access;
            return i + 1;
        }
    return 0;
}

static size_t keep(char *ptr, size_t size, size_t n, void *user)
{
    int h = (int)(long)user - 1;
    char *grown = realloc(handles[h].data, handles[h].len + size * n);
    if (!grown)
        return 0;
    memcpy(grown + handles[h].len, ptr, size * n);
    handles[h].data = grown;
    handles[h].len += size * n;
    return size * n;
}

/* Lets the transfer of handle h go on for a while; notes when it has ended. */
static void pump(int h)
{
    int running = 0;
    curl_multi_perform(handles[h].multi, &running);
    if (running)
        curl_multi_wait(handles[h].multi, NULL, 0, 100, NULL);
    else
        handles[h].done = 1;
}

/* The user's proxy as "host:port" when ProxyEnable is 1, else an empty string. */
static void user_proxy(char *proxy, size_t size)
{
    char path[1024], text[4096];
    proxy[0] = 0;
    snprintf(path, sizeof path, "%s/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/"
             "internet settings/values.xml", getenv("HOME") ? getenv("HOME") : "");
    FILE *f = fopen(path, "r");
    if (!f)
        return;
    size_t n = fread(text, 1, sizeof text - 1, f);
    fclose(f);
    text[n] = 0;
    char *enable = strstr(text, "name=\"ProxyEnable\"");
    char *server = strstr(text, "name=\"ProxyServer\"");
    if (!enable || !server || !(enable = strchr(enable, '>')) || atoi(enable + 1) != 1 || !(server = strchr(server, '>')))
        return;
    server++;
    size_t len = strcspn(server, "<");
    if (len >= size)
        len = size - 1;
    memcpy(proxy, server, len);
    proxy[len] = 0;
}

int InternetOpenA(const char *agent, int access, const char *proxy, const char *bypass, int flags)
{
    return new_handle(access);
}

int InternetOpenUrlA(int session, const char *url, const char *headers, int headers_length, int flags, int context)
{
    if (session < 1 || session > MAX_HANDLES || !handles[session - 1].used)
        return 0;
    int h = new_handle(0);
    if (!h)
        return 0;
    char proxy[256] = "";
    if (handles[session - 1].access == 0)
        user_proxy(proxy, sizeof proxy);
    handles[h - 1].easy = curl_easy_init();
    curl_easy_setopt(handles[h - 1].easy, CURLOPT_URL, url);
    curl_easy_setopt(handles[h - 1].easy, CURLOPT_PROXY, proxy);
    curl_easy_setopt(handles[h - 1].easy, CURLOPT_WRITEFUNCTION, keep);
    curl_easy_setopt(handles[h - 1].easy, CURLOPT_WRITEDATA, (void *)(long)h);
    curl_easy_setopt(handles[h - 1].easy, CURLOPT_CONNECTTIMEOUT, 10L);
    handles[h - 1].multi = curl_multi_init();
    curl_multi_add_handle(handles[h - 1].multi, handles[h - 1].easy);
    /* The handle is given once the answer has begun, and only for a good answer. */
    long status = 0;
    while (!handles[h - 1].done && status == 0) {
        pump(h - 1);
        curl_easy_getinfo(handles[h - 1].easy, CURLINFO_RESPONSE_CODE, &status);
    }
    int msgs;
    CURLMsg *msg = curl_multi_info_read(handles[h - 1].multi, &msgs);
    if ((msg && msg->msg == CURLMSG_DONE && msg->data.result != CURLE_OK) || status == 0 || status >= 400) {
        InternetCloseHandle(h);
        return 0;
    }
    return h;
}

short InternetReadFile(int file, void *buffer, int to_read, int *read)
{
    *read = 0;
    if (file < 1 || file > MAX_HANDLES || !handles[file - 1].used)
        return 0;
    while (handles[file - 1].easy && !handles[file - 1].done && handles[file - 1].pos == handles[file - 1].len)
        pump(file - 1);
    size_t left = handles[file - 1].len - handles[file - 1].pos;
    size_t n = left < (size_t)to_read ? left : (size_t)to_read;
    memcpy(buffer, handles[file - 1].data + handles[file - 1].pos, n);
    handles[file - 1].pos += n;
    *read = (int)n;
    return 1;
}

short InternetCloseHandle(int handle)
{
    if (handle < 1 || handle > MAX_HANDLES || !handles[handle - 1].used)
        return 0;
    if (handles[handle - 1].multi) {
        curl_multi_remove_handle(handles[handle - 1].multi, handles[handle - 1].easy);
        curl_easy_cleanup(handles[handle - 1].easy);
        curl_multi_cleanup(handles[handle - 1].multi);
    }
    free(handles[handle - 1].data);
    handles[handle - 1].used = 0;
    return 1;
}
