Imports EvlaTro
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Object 10 of project 1, version 1, below root object 9; users 5 (alice) and 6 (bob).
''' </summary>
Public Class EvlaTroTests

    ''' <summary>
    ''' Every test class truncates and reloads the same database, which is why the assembly turns
    ''' off parallel test runs. Object 9 is its own parent and serves as the root, and MR object 10
    ''' sits under it.
    ''' </summary>
    Public Sub New()
        TestDb.BaseData("insert into objects (id, project_id, obj_key, obj_type, obj_name, obj_description, obj_status, obj_version) values " &
                    "(9, 1, 'PRD-9', 'PRD', 'Root', '', 'NEW', 1), (10, 1, 'MR-10', 'MR', 'Login', 'old text', 'NEW', 1)",
                    "insert into objects_ver_view (id, view_version, original_id, parent_original_id, action_type) values " &
                    "(9, 1, 9, 9, 'FILL'), (10, 1, 10, 9, 'FILL')")
    End Sub

    <Fact>
    Public Sub LockObjectLocksForThatUserOnly()
        Dim api As New QPackAPI
        Dim trace As String = ""
        ' The trace is passed back by reference and used as the assertion message, so a failure
        ' shows why the lock was refused.
        Assert.True(api.LockObject(10, 5, trace), trace)
        ' isObjectLock takes the user first and the object second, the reverse of LockObject.
        Assert.True(api.isObjectLock(5, 10))
        Assert.False(api.isObjectLock(6, 10))
        ' The lock is stored as the user id in objects.lock_user.
        Assert.Equal(5, CInt(TestDb.Scalar("select lock_user from objects where id = 10")))
    End Sub

    <Fact>
    Public Sub SaveObjectChangesTheSentFieldsAndWritesHistory()
        Dim api As New QPackAPI
        Assert.True(api.LockObject(10, 5, ""))
        ' Fields are separated by "!!N$ew_Sp$lit!!", and each field is a column name, "-+-+-" and
        ' its value. The ampersand, apostrophe and tags are stored as sent.
        Assert.True(api.SaveObject("10", 5, "obj_description-+-+-<p>new & O'Brien</p>!!N$ew_Sp$lit!!obj_name-+-+-Log & on"))
        Assert.Equal("<p>new & O'Brien</p>", TestDb.Scalar("select obj_description from objects where id = 10"))
        Assert.Equal("Log & on", TestDb.Scalar("select obj_name from objects where id = 10"))
        ' sys_history keeps the previous value of each changed column.
        Assert.Equal("old text", TestDb.Scalar("select originalvalue from sys_history where obj_id = 10 and column_name = 'obj_description'"))
        Assert.Equal("Login", TestDb.Scalar("select originalvalue from sys_history where obj_id = 10 and column_name = 'obj_name'"))
        ' Saving leaves the lock in place.
        Assert.Equal(5, CInt(TestDb.Scalar("select lock_user from objects where id = 10")))
    End Sub

    <Fact>
    Public Sub UnlockSavesAndFreesTheLock()
        Dim api As New QPackAPI
        Dim trace As String = ""
        Assert.True(api.LockObject(10, 5, trace))
        ' Unlock saves the fields it is given and then sets lock_user back to 0.
        Assert.True(api.Unlock("10", 5, "obj_description-+-+-unlocked text", trace), trace)
        Assert.Equal("unlocked text", TestDb.Scalar("select obj_description from objects where id = 10"))
        Assert.Equal(0, CInt(TestDb.Scalar("select lock_user from objects where id = 10")))
    End Sub

    <Fact>
    Public Sub GetFieldReadsAColumn()
        Assert.Equal("Login", New QPackAPI().getField("10", "obj_name"))
    End Sub

    <Fact>
    Public Sub LockHeldByAnotherUserIsRefused()
        Dim api As New QPackAPI
        Dim trace As String = ""
        Assert.True(api.LockObject(10, 5, trace))
        ' A second user's lock is refused with a fixed trace message, and the first user's lock
        ' remains.
        Assert.False(api.LockObject(10, 6, trace))
        Assert.Equal("Object is locked by another user", trace)
        Assert.Equal(5, CInt(TestDb.Scalar("select lock_user from objects where id = 10")))
    End Sub

    <Fact>
    Public Sub MissingObjectFails()
        Dim api As New QPackAPI
        Dim trace As String = ""
        ' An object that does not exist gives false from both lock calls and an empty string from
        ' getField.
        Assert.False(api.LockObject(99, 5, trace))
        Assert.Equal("Object id:99 not found", trace)
        Assert.False(api.isObjectLock(5, 99))
        Assert.Equal("", api.getField("99", "obj_name"))
    End Sub

    <Fact>
    Public Sub SaveOfAnObjectLockedByAnotherUserIsRefused()
        Dim api As New QPackAPI
        Assert.True(api.LockObject(10, 5, ""))
        ' A save by a user who does not hold the lock is refused, and the row stays unchanged.
        Assert.False(api.SaveObject("10", 6, "obj_name-+-+-Hijacked"))
        Assert.Equal("Login", TestDb.Scalar("select obj_name from objects where id = 10"))
    End Sub
End Class
