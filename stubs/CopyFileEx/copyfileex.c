/*
 * Stand-in for kernel32.dll's CopyFileEx, which the configuration tool's backup window (011_Utility,
 * FormCreateBackup.vb) calls through Declare Auto Function CopyFileEx Lib "kernel32.dll". Mono has no
 * kernel32: this native library (libcopyfileex.so, built beside the program) exports CopyFileEx with the
 * arguments as FormCreateBackup declares them, and the program's config maps the call to it (app.config,
 * <dllmap>). It copies the file in chunks as CopyFileEx does: the progress routine is called once when the
 * file's stream starts (reason 1, CALLBACK_STREAM_SWITCH) and after each chunk (reason 0,
 * CALLBACK_CHUNK_FINISHED) with the sizes so far; its answer 0 continues, 1 (PROGRESS_CANCEL) stops and
 * removes the copy, 2 (PROGRESS_STOP) stops and keeps it, 3 (PROGRESS_QUIET) copies on without further calls.
 * Flag 1 (COPY_FILE_FAIL_IF_EXISTS) refuses an existing copy; otherwise it is overwritten. The cancel flag
 * is declared by value (lpBool): the caller cancels through its progress routine. Returns nonzero on success.
 * Strings are UTF-8 (Mono's marshalling of Declare Auto on Linux).
 */
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdlib.h>
#include <sys/stat.h>
#include <unistd.h>

#define CHUNK (1024 * 1024)

typedef int32_t (*progress_routine)(int64_t total_file_size, int64_t total_bytes_transferred,
                                    int64_t stream_size, int64_t stream_bytes_transferred,
                                    int32_t stream_number, int32_t callback_reason,
                                    int32_t source_file, int32_t destination_file, int32_t data);

int32_t CopyFileEx(const char *existing_file, const char *new_file, progress_routine progress,
                   int32_t data, int32_t cancel, int32_t flags)
{
    struct stat st;
    int in, out, call = progress != NULL, result = 0;
    int64_t done = 0;
    int32_t answer = 0;
    char *buffer;
    (void)cancel;
    if (existing_file == NULL || new_file == NULL) return 0;
    in = open(existing_file, O_RDONLY);
    if (in < 0) return 0;
    if (fstat(in, &st) != 0) { close(in); return 0; }
    out = open(new_file, O_WRONLY | O_CREAT | O_TRUNC | ((flags & 1) ? O_EXCL : 0), st.st_mode & 0777);
    if (out < 0) { close(in); return 0; }
    buffer = malloc(CHUNK);
    if (buffer == NULL) goto fail;

    if (call) {
        answer = progress(st.st_size, 0, st.st_size, 0, 1, 1, in, out, data);
        if (answer == 1 || answer == 2) goto stopped;
        if (answer == 3) call = 0;
    }
    for (;;) {
        ssize_t got = read(in, buffer, CHUNK), written = 0;
        if (got < 0) { if (errno == EINTR) continue; goto fail; }
        if (got == 0) break;
        while (written < got) {
            ssize_t n = write(out, buffer + written, got - written);
            if (n < 0) { if (errno == EINTR) continue; goto fail; }
            written += n;
        }
        done += got;
        if (call) {
            answer = progress(st.st_size, done, st.st_size, done, 1, 0, in, out, data);
            if (answer == 1 || answer == 2) goto stopped;
            if (answer == 3) call = 0;
        }
    }
    result = 1;
    free(buffer);
    close(in);
    if (close(out) != 0) { unlink(new_file); return 0; }
    return result;

stopped:
    /* PROGRESS_CANCEL removes the partial copy; PROGRESS_STOP keeps it. Either way the call fails. */
    free(buffer);
    close(in);
    close(out);
    if (answer == 1) unlink(new_file);
    return 0;

fail:
    free(buffer);
    close(in);
    close(out);
    unlink(new_file);
    return 0;
}
