package com.example.examplemod;

public class ExampleMod {
    public static final String MODID = "examplemod";
}
