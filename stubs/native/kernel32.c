/* Stand-in for the Windows kernel32 entry points the program declares (SharedMemory.vb,
 * Lib_Method.vb, NT60_Modbus.vb): named shared memory, GetTickCount and timer-queue timers.
 * It is C because Visual Basic cannot export native entry points. The program's .exe.config
 * maps "kernel32" and "kernel32.dll" to this library.
 * Build: gcc -shared -fPIC -O2 -o libkernel32.so kernel32.c -lpthread -lrt
 * Handles are 32-bit; handle parameters are taken as 64-bit and only the low 32 bits used,
 * since the callers pass Int32, Int64 or IntPtr. */
#include <errno.h>
#include <fcntl.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <sys/file.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

typedef void (*timer_callback)(void *parameter, int32_t timer_fired);

enum { MAPPING = 1, TIMER = 2 };

struct object {
    struct object *next;
    uint32_t handle;
    int kind;
    int fd;                       /* mapping */
    timer_callback callback;      /* timer */
    void *parameter;
    uint32_t period;
    int stop;
    struct timespec due;
    pthread_cond_t wake;
};

struct view {
    struct view *next;
    void *address;
    size_t size;
    int fd;                       /* dup of the mapping's fd: holds the shared lock while mapped */
};

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static struct object *objects;
static struct view *views;
static uint32_t last_handle;

static uint32_t add_object(struct object *o, int kind)
{
    o->kind = kind;
    do last_handle += 4; while (last_handle == 0);
    o->handle = last_handle;
    o->next = objects;
    objects = o;
    return o->handle;
}

/* The link that points at the object with this handle (kind 0 = any kind), or NULL. */
static struct object **find_object(uint32_t handle, int kind)
{
    for (struct object **p = &objects; *p; p = &(*p)->next)
        if ((*p)->handle == handle && (kind == 0 || (*p)->kind == kind))
            return p;
    return NULL;
}

static struct object *take_object(uint32_t handle, int kind)
{
    struct object **p = find_object(handle, kind), *o = p ? *p : NULL;
    if (o != NULL) *p = o->next;
    return o;
}

/* Called with the lock held; the timer thread frees the object. */
static void stop_timer(struct object *t)
{
    t->stop = 1;
    pthread_cond_signal(&t->wake);
}

/* The name, e.g. "\Soft\Supervise.pb", becomes "/_Soft_Supervise.pb" (UTF-8). */
static int shm_name(const uint16_t *name, char *out, size_t size)
{
    size_t n = 0;
    out[n++] = '/';
    /* KERNEL32_SESSION names a session, as Windows keeps one namespace a session. */
    for (const char *s = getenv("KERNEL32_SESSION"); s && *s && n + 2 < size; s++) out[n++] = *s;
    for (; *name; name++) {
        uint16_t c = *name;
        if (n + 4 >= size) return -1;
        if (c == '/' || c == '\\') out[n++] = '_';
        else if (c < 0x80) out[n++] = (char)c;
        else if (c < 0x800) { out[n++] = (char)(0xC0 | c >> 6); out[n++] = (char)(0x80 | (c & 0x3F)); }
        else { out[n++] = (char)(0xE0 | c >> 12); out[n++] = (char)(0x80 | (c >> 6 & 0x3F)); out[n++] = (char)(0x80 | (c & 0x3F)); }
    }
    out[n] = 0;
    return n > 1 ? 0 : -1;
}

/* Only the paging-file form (hFile = -1) with a name. The block lives while any process holds
 * a handle or view (each holds a shared flock); the first opener after that clears it. */
int32_t CreateFileMapping(int64_t hFile, int64_t attributes, int32_t protect,
                          int32_t size_high, int32_t size_low, const uint16_t *name)
{
    char path[256];
    struct stat st;
    off_t size = (off_t)((uint64_t)(uint32_t)size_high << 32 | (uint32_t)size_low);
    (void)attributes; (void)protect;
    if ((uint32_t)hFile != 0xFFFFFFFFu || name == NULL || shm_name(name, path, sizeof path) != 0)
        return 0;
    int fd = shm_open(path, O_RDWR | O_CREAT, 0666);
    if (fd < 0) return 0;
    if (flock(fd, LOCK_EX | LOCK_NB) == 0 && ftruncate(fd, 0) != 0) { close(fd); return 0; }
    if (flock(fd, LOCK_SH) != 0 || fstat(fd, &st) != 0 ||
        (st.st_size < size && ftruncate(fd, size) != 0) || (st.st_size == 0 && size == 0)) {
        close(fd);
        return 0;
    }
    struct object *o = calloc(1, sizeof *o);
    if (o == NULL) { close(fd); return 0; }
    o->fd = fd;
    pthread_mutex_lock(&lock);
    uint32_t handle = add_object(o, MAPPING);
    pthread_mutex_unlock(&lock);
    return (int32_t)handle;
}

/* bytes = 0 maps from the offset to the end of the block. */
void *MapViewOfFile(int64_t handle, int32_t access, int32_t offset_high, int32_t offset_low, int64_t bytes)
{
    void *address = NULL;
    struct stat st;
    off_t offset = (off_t)((uint64_t)(uint32_t)offset_high << 32 | (uint32_t)offset_low);
    size_t size = (uint32_t)bytes;
    pthread_mutex_lock(&lock);
    struct object **p = find_object((uint32_t)handle, MAPPING), *o = p ? *p : NULL;
    if (o != NULL) {
        struct view *v = malloc(sizeof *v);
        if (v != NULL && fstat(o->fd, &st) == 0 && offset < st.st_size) {
            if (size == 0) size = (size_t)(st.st_size - offset);
            int prot = PROT_READ | ((access & 2) ? PROT_WRITE : 0);
            address = mmap(NULL, size, prot, MAP_SHARED, o->fd, offset);
            if (address == MAP_FAILED || (v->fd = dup(o->fd)) < 0) {
                if (address != MAP_FAILED) munmap(address, size);
                address = NULL;
            } else {
                v->address = address;
                v->size = size;
                v->next = views;
                views = v;
                v = NULL;
            }
        }
        free(v);
    }
    pthread_mutex_unlock(&lock);
    return address;
}

int32_t UnmapViewOfFile(void *address)
{
    pthread_mutex_lock(&lock);
    for (struct view **p = &views; *p; p = &(*p)->next) {
        struct view *v = *p;
        if (v->address == address) {
            *p = v->next;
            pthread_mutex_unlock(&lock);
            munmap(v->address, v->size);
            close(v->fd);
            free(v);
            return 1;
        }
    }
    pthread_mutex_unlock(&lock);
    return 0;
}

/* Closes a mapping handle (its views stay valid) or deletes a timer. */
int32_t CloseHandle(int64_t handle)
{
    pthread_mutex_lock(&lock);
    struct object *o = take_object((uint32_t)handle, 0);
    if (o != NULL && o->kind == TIMER) stop_timer(o);
    pthread_mutex_unlock(&lock);
    if (o == NULL) return 0;
    if (o->kind == MAPPING) {
        close(o->fd);
        free(o);
    }
    return 1;
}

uint32_t GetTickCount(void)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (uint32_t)((uint64_t)now.tv_sec * 1000 + (uint64_t)now.tv_nsec / 1000000);
}

static void add_ms(struct timespec *t, uint32_t ms)
{
    t->tv_sec += ms / 1000;
    t->tv_nsec += (long)(ms % 1000) * 1000000;
    if (t->tv_nsec >= 1000000000) { t->tv_sec++; t->tv_nsec -= 1000000000; }
}

/* One thread per timer: waits for the due time, calls back without the lock held, then
 * waits a period (or, once fired with period 0, until deleted). */
static void *timer_thread(void *arg)
{
    struct object *t = arg;
    pthread_mutex_lock(&lock);
    for (;;) {
        int r = 0;
        while (!t->stop && r != ETIMEDOUT)
            r = t->due.tv_sec < 0 ? pthread_cond_wait(&t->wake, &lock)
                                  : pthread_cond_timedwait(&t->wake, &lock, &t->due);
        if (t->stop) break;
        if (t->period == 0) {
            t->due.tv_sec = -1;
        } else {
            struct timespec now;
            add_ms(&t->due, t->period);
            clock_gettime(CLOCK_MONOTONIC, &now);
            if (t->due.tv_sec < now.tv_sec || (t->due.tv_sec == now.tv_sec && t->due.tv_nsec < now.tv_nsec))
                t->due = now;
        }
        pthread_mutex_unlock(&lock);
        t->callback(t->parameter, 1);
        pthread_mutex_lock(&lock);
    }
    pthread_mutex_unlock(&lock);
    pthread_cond_destroy(&t->wake);
    free(t);
    return NULL;
}

/* Only the default queue (TimerQueue = NULL); Flags are not needed (Period 0 fires once). */
int32_t CreateTimerQueueTimer(intptr_t *new_timer, void *queue, timer_callback callback, void *parameter,
                              uint32_t due_time, uint32_t period, uint32_t flags)
{
    pthread_condattr_t ca;
    pthread_attr_t ta;
    pthread_t thread;
    (void)flags;
    if (new_timer == NULL || queue != NULL || callback == NULL) return 0;
    struct object *t = calloc(1, sizeof *t);
    if (t == NULL) return 0;
    t->callback = callback;
    t->parameter = parameter;
    t->period = period;
    clock_gettime(CLOCK_MONOTONIC, &t->due);
    add_ms(&t->due, due_time);
    pthread_condattr_init(&ca);
    pthread_condattr_setclock(&ca, CLOCK_MONOTONIC);
    pthread_cond_init(&t->wake, &ca);
    pthread_condattr_destroy(&ca);
    pthread_attr_init(&ta);
    pthread_attr_setdetachstate(&ta, PTHREAD_CREATE_DETACHED);
    pthread_mutex_lock(&lock);
    int r = pthread_create(&thread, &ta, timer_thread, t);
    if (r == 0) *new_timer = (intptr_t)add_object(t, TIMER);
    pthread_mutex_unlock(&lock);
    pthread_attr_destroy(&ta);
    if (r != 0) {
        pthread_cond_destroy(&t->wake);
        free(t);
        return 0;
    }
    return 1;
}

/* Does not wait for a running callback, so it may be called from inside one. */
int32_t DeleteTimerQueueTimer(void *queue, int64_t timer, void *completion_event)
{
    (void)queue; (void)completion_event;
    pthread_mutex_lock(&lock);
    struct object *t = take_object((uint32_t)timer, TIMER);
    if (t != NULL) stop_timer(t);
    pthread_mutex_unlock(&lock);
    return t != NULL;
}

/* Nothing here creates timer queues, so no queue handle is valid. */
int32_t DeleteTimerQueue(void *queue)
{
    (void)queue;
    return 0;
}
